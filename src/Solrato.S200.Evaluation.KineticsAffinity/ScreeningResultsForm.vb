''' <summary>
''' Presents kinetics/affinity screening results in an MDI child window and holds the state that is
''' saved per evaluation or per item. ScreeningResultsForm keeps almost no data of its own: its view
''' properties pass straight through to the hosted _screeningControl, and it re-raises that
''' control's ShowResultsDialog and PrintRequested events with the form as sender. ScreeningSettings
''' loads thumbnail settings, sample keys, column definitions, main form settings, optional
''' adjustment settings and model fits from an XML section plus a binary reader. It writes them back
''' with Save, and UpdateForEdit reconciles its model fits with freshly read data. Copy round-trips
''' through Save and the loading constructor, ScreeningSetup is a plain data holder, and
''' ScreeningToolStripRenderer fills tool strips with one brush and draws no border.
''' </summary>
Friend Class ScreeningResultsForm
  Inherits S200.Evaluation.EvaluationManagement.MDIChildBaseForm

  Public Event ShowResultsDialog As EventHandler(Of ModelFitEventArgs)
  Public Event PrintRequested As EventHandler(Of ActiveScreeningResultsFormEventArgs)

  Public Overrides ReadOnly Property EvaluationItemName() As String
    Get
      ' The name comes from the first model fit only; with no kinetic data or no fits an empty
      ' string is returned.
      If KinData IsNot Nothing AndAlso KinData.ModelFitCount > 0 Then
        Return KinData.ModelFitAtPos(0).Item
      Else
        Return String.Empty
      End If
    End Get
  End Property
  Public Overrides ReadOnly Property EvaluationItemClassDisplayName() As String
    Get
      Return ItemClassDisplayName
    End Get
  End Property
  Public Property ItemClassDisplayName() As String
  Public Overrides ReadOnly Property HelpTopic() As String
    Get
      ' The topic is the type name, an underscore and the enum member name, giving
      ' "KineticsAffinity_ScreeningResults".
      Return GetType(KineticsAffinity).Name & "_" & EnumsAndHelp.HelpTopic.ScreeningResults.ToString
    End Get
  End Property
  Public Property Settings() As ThumbnailSettings
    Get
      Return _screeningControl.Settings
    End Get
    Set(ByVal value As ThumbnailSettings)
      _screeningControl.Settings = value
    End Set
  End Property
  Public Property KinData() As IKineticData
    Get
      Return _screeningControl.KinData
    End Get
    Set(ByVal value As IKineticData)
      ' ViewMode is set before KinData so the control is already in results view when it receives
      ' the data.
      _screeningControl.ViewMode = ScreeningViewMode.Results
      _screeningControl.KinData = value
    End Set
  End Property
  Public Property Columns() As ColumnDefinitionList
    Get
      Return _screeningControl.Columns
    End Get
    Set(ByVal value As ColumnDefinitionList)
      _screeningControl.Columns = value
    End Set
  End Property
  Public Property AdjustmentSettings() As S200.Evaluation.KineticsAffinity.IAdjustmentSettings
    Get
      Return _screeningControl.AdjustmentSettings
    End Get
    Set(ByVal value As S200.Evaluation.KineticsAffinity.IAdjustmentSettings)
      _screeningControl.AdjustmentSettings = value
    End Set
  End Property
  Public Property Mode() As EnumsAndHelp.KineticsAffinityMode
    Get
      Return _screeningControl.Mode
    End Get
    Set(ByVal value As EnumsAndHelp.KineticsAffinityMode)
      _screeningControl.Mode = value
    End Set
  End Property
  Public Property MainScreeningFormSettings() As MainScreeningFormSettings
    Get
      Return _screeningControl.MainScreeningFormSettings
    End Get
    Set(ByVal value As MainScreeningFormSettings)
      _screeningControl.MainScreeningFormSettings = value
    End Set
  End Property
  Public Property CreatedByPublishedMethod() As Boolean
    Get
      Return _screeningControl.CreatedByPublishedMethod
    End Get
    Set(ByVal value As Boolean)
      _screeningControl.CreatedByPublishedMethod = value
    End Set
  End Property
  ''' <summary>
  ''' Unlike the other properties, this one is stored on the form and not forwarded to the control.
  ''' </summary>
  Public Property ScreeningSettings() As ScreeningSettings
  Public Sub UpdateItem(ByVal type As S200.Evaluation.EvaluationManagement.UpdateType)
    _screeningControl.UpdateItem(type)
  End Sub
  ''' <summary>
  ''' Setting MdiParent before Show opens the form as an MDI child; any failure is reported in a
  ''' dialog owned by the parent instead of propagating.
  ''' </summary>
  Friend Overloads Sub Show(ByVal mdiParent As System.Windows.Forms.Form)
    Try
      MyBase.MdiParent = mdiParent
      Show()
      Focus()
    Catch ex As Exception
      ExceptionManagement.ExceptionManager.Instance.ShowDialog(MyBase.MdiParent, ex)
    End Try
  End Sub

  Friend Sub SetSplitter()
    _screeningControl.SetSplitter()
  End Sub

  Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
    MyBase.OnLoad(e)
    ' Double buffering is enabled after the base load has run, to reduce flicker when the form
    ' repaints.
    SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)
  End Sub
  ''' <summary>
  ''' The control's own event arguments are passed on unchanged, and only the sender becomes this
  ''' form; exceptions thrown by subscribers are shown in a dialog.
  ''' </summary>
  Public Sub ShowResultsDialogHandler(ByVal sender As Object, ByVal e As ModelFitEventArgs) Handles _screeningControl.ShowResultsDialog
    Try
      RaiseEvent ShowResultsDialog(Me, e)
    Catch ex As Exception
      ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
    End Try
  End Sub
  ''' <summary>
  ''' The control's plain EventArgs are replaced by arguments that carry this form, so handlers know
  ''' which results window to print.
  ''' </summary>
  Private Sub ScreeningControl_PrintRequested(ByVal sender As Object, ByVal e As System.EventArgs) Handles _screeningControl.PrintRequested
    Try
      RaiseEvent PrintRequested(Me, New ActiveScreeningResultsFormEventArgs(Me))
    Catch ex As Exception
      ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
    End Try
  End Sub

  Public Sub New()
    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
  End Sub

End Class

''' <summary>
''' Holds the contents to be saved to file on a per-evaluation or per-item basis.
''' </summary>
Friend Class ScreeningSettings
  Implements IDisposable

#Region " Constants for XML "
  ''' <summary>
  ''' Save and the loading constructor use these same names, so renaming one stops previously saved
  ''' settings from loading.
  ''' </summary>
  Private Const _THUMBNAIL_SETTINGS_SECTION As String = "thumbnailSettings"
  Private Const _SAMPLE_DICTIONARY_KEYS_SECTION As String = "sampleDictionaryKeys"
  Private Const _KEY_NODE As String = "key"
  Private Const _MODEL_FITS_SECTION As String = "modelFits"
  Private Const _MAIN_SCREENING_FORM_NODE As String = "mainScreeeningForm"
  Private Const _ADJUSTMENT_SETTINGS_SECTION As String = "adjustmentSettings"
  Private Const _COLUMN_DEFINITIONS_SECTION As String = "columnDefinitions"
#End Region

  ''' <summary>
  ''' Only the loading constructor sets this; the mode-only constructor leaves it Nothing, and Copy
  ''' passes the same instance on.
  ''' </summary>
  Private _preferences As S200.Evaluation.EvaluationManagement.Preferences

  Public Property ThumbnailSettings() As ThumbnailSettings
  Public Property SampleMultipleRmaxKeys() As HashSet(Of SampleMultipleRmaxKey)
  Public Property ModelFits() As S200.Evaluation.KineticsAffinity.ModelFitCollection
  Public Property MainScreeningFormSettings() As MainScreeningFormSettings
  Public Property AdjustmentSettings() As S200.Evaluation.KineticsAffinity.AdjustmentSettings
  Public Property ColumnDefinitions() As ColumnDefinitionList
  Public ReadOnly Property Preferences() As S200.Evaluation.EvaluationManagement.Preferences
    Get
      Return _preferences
    End Get
  End Property

  ''' <summary>
  ''' Only MainScreeningFormSettings is created here; Save uses the other properties without null
  ''' checks (except AdjustmentSettings), so they must be assigned before saving.
  ''' </summary>
  Public Sub New(ByVal mode As EnumsAndHelp.KineticsAffinityMode)
    Me.MainScreeningFormSettings = New MainScreeningFormSettings
  End Sub

  Public Sub New(ByVal section As XmlManagement.XmlSection, ByVal reader As System.IO.BinaryReader, ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal names As ItemAndEvaluationName, ByVal dataReader As Solrato.Data.EvaluationDataManagement.DataReader, ByVal preferences As S200.Evaluation.EvaluationManagement.Preferences)
    Dim subSection As XmlManagement.XmlSection = section.GetSection(_THUMBNAIL_SETTINGS_SECTION)
    Me.ThumbnailSettings = New ThumbnailSettings(subSection, preferences)

    subSection = section.GetSection(_SAMPLE_DICTIONARY_KEYS_SECTION)
    Dim keys As IEnumerable(Of System.Xml.XmlNode) = subSection.GetChildNodes.Cast(Of System.Xml.XmlNode)()
    ' Each child node of the keys section becomes one key, and the HashSet collapses any keys that
    ' compare equal.
    Me.SampleMultipleRmaxKeys = New HashSet(Of SampleMultipleRmaxKey)(keys.Select(Function(n) New SampleMultipleRmaxKey(Util.CreateSection(n))))

    subSection = section.GetSection(_COLUMN_DEFINITIONS_SECTION)
    Me.ColumnDefinitions = ColumnDefinitionList.OpenForMode(subSection, mode)

    subSection = section.GetSection(_MAIN_SCREENING_FORM_NODE)
    Me.MainScreeningFormSettings = New MainScreeningFormSettings(subSection)

    subSection = section.GetSection(_ADJUSTMENT_SETTINGS_SECTION)
    ' The adjustment section is optional, matching Save, which writes it only when
    ' AdjustmentSettings is not Nothing.
    If subSection IsNot Nothing Then
      Me.AdjustmentSettings = New S200.Evaluation.KineticsAffinity.AdjustmentSettings(subSection)
    Else
      Me.AdjustmentSettings = Nothing
    End If

    subSection = section.GetSection(_MODEL_FITS_SECTION)
    ' Model fits are loaded last because their constructor needs the ColumnDefinitions and
    ' AdjustmentSettings read above.
    Me.ModelFits = New ModelFitCollection(subSection, names, ColumnDefinitions, AdjustmentSettings, reader, dataReader)

    _preferences = preferences
  End Sub


  ''' <summary>
  ''' Makes repeated Dispose calls do nothing after the first.
  ''' </summary>
  Private disposedValue As Boolean = False        ' To detect redundant calls

  ' IDisposable
  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    If Not Me.disposedValue Then
      ' The model fit collection is disposed only on an explicit Dispose; the references below are
      ' cleared in both cases.
      If disposing Then
        If ModelFits IsNot Nothing Then
          ModelFits.Dispose()
        End If
      End If

      ThumbnailSettings = Nothing
      SampleMultipleRmaxKeys = Nothing
      ModelFits = Nothing
      MainScreeningFormSettings = Nothing
      AdjustmentSettings = Nothing
      ColumnDefinitions = Nothing
    End If
    Me.disposedValue = True
  End Sub

#Region " IDisposable Support "
  ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
  Public Sub Dispose() Implements IDisposable.Dispose
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub
#End Region

  ''' <summary>
  ''' Each part goes into its own child section named by the constants above; only the model fits
  ''' also write to the binary writer.
  ''' </summary>
  Public Sub Save(ByVal section As XmlManagement.XmlSection, ByVal writer As System.IO.BinaryWriter)
    Dim doc As System.Xml.XmlDocument = section.Document

    Dim subSection As XmlManagement.XmlSection = Util.CreateSection(_THUMBNAIL_SETTINGS_SECTION, doc)
    Me.ThumbnailSettings.Save(subSection)
    section.AddChildSection(subSection)

    subSection = Util.CreateSection(_SAMPLE_DICTIONARY_KEYS_SECTION, doc)
    ' One "key" child per sample key, which the loading constructor reads back from the section's
    ' child nodes.
    For Each key As SampleMultipleRmaxKey In SampleMultipleRmaxKeys
      Dim keySection As XmlManagement.XmlSection = Util.CreateSection(_KEY_NODE, doc)
      key.Save(keySection)
      subSection.AddChildSection(keySection)
    Next
    section.AddChildSection(subSection)

    subSection = Util.CreateSection(_MODEL_FITS_SECTION, doc)
    Me.ModelFits.Save(subSection, writer)
    section.AddChildSection(subSection)

    subSection = Util.CreateSection(_MAIN_SCREENING_FORM_NODE, doc)
    Me.MainScreeningFormSettings.Save(subSection)
    section.AddChildSection(subSection)

    ' When omitted, the loading constructor finds no section and sets AdjustmentSettings to
    ' Nothing.
    If AdjustmentSettings IsNot Nothing Then
      subSection = Util.CreateSection(_ADJUSTMENT_SETTINGS_SECTION, doc)
      Me.AdjustmentSettings.Save(subSection)
      section.AddChildSection(subSection)
    End If

    subSection = Util.CreateSection(_COLUMN_DEFINITIONS_SECTION, doc)
    Me.ColumnDefinitions.Save(subSection)
    section.AddChildSection(subSection)
  End Sub

  ''' <summary>
  ''' Refreshes adjustment settings when the data requires it, then rereads the model fits and
  ''' matches them to the existing fits by Key. Existing fits are kept, updated or removed; new fits
  ''' are not added.
  ''' </summary>
  Public Sub UpdateForEdit(ByVal dataReader As Solrato.Data.EvaluationDataManagement.DataReader, ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal names As ItemAndEvaluationName)
    If AdjustmentSettings IsNot Nothing AndAlso AdjustmentSettings.UpdateRequired(dataReader) Then
      If AdjustmentSettings.AdjustmentEnabled Then
        'since the model fit collection is about to be reused, we need to clear the model fit results that used the constant Rmax
        For Each fit As ModelFit In ModelFits.Where(Function(m) m.HasAnyResultsAndConstRmax)
          If fit.IsAccepted Then
            fit.ChangeFitStatus(FitStatus.Cleared)
          End If
          fit.ClearResultsForAllModelsWithConstRmax()
        Next
      End If
      'now update the settings
      AdjustmentSettings.Update(dataReader)
    End If

    ' This collection is temporary and is disposed at the end of the Using block; it serves only
    ' as the source of keys and curve sets.
    Using newModelFits As New ModelFitCollection(dataReader, mode, names, AdjustmentSettings, ThumbnailSettings.ThumbnailPlotType, SampleMultipleRmaxKeys, Nothing)
      ' GroupJoin yields each existing fit once with every new fit that has the same key. With
      ' existing keys A and B and new keys A and C, A gets one match, B gets an empty sequence and
      ' C is ignored.
      Dim join = ModelFits.GroupJoin( _
               newModelFits, _
               Function(existing As ModelFit) existing.Key, _
               Function(newModelFit As ModelFit) newModelFit.Key, _
               Function(existing As ModelFit, matchingNewModelFits As IEnumerable(Of ModelFit)) _
                 New With {.ModelFit = existing, .MatchingNewModelFits = matchingNewModelFits})

      ' The join is materialized before the loop because the loop removes items from ModelFits,
      ' the lazy join's source.
      Dim modelFitMatchesToRemove = join.ToList

      For Each modelFitMatch In modelFitMatchesToRemove
        Dim existingModelFit As ModelFit = modelFitMatch.ModelFit
        ' A fit with no match, which GroupJoin gives as an empty sequence, or with several matches
        ' is dropped together with its sample key.
        If modelFitMatch.MatchingNewModelFits Is Nothing OrElse modelFitMatch.MatchingNewModelFits.Count <> 1 Then
          SampleMultipleRmaxKeys.Remove(existingModelFit.Key)
          ModelFits.Remove(existingModelFit)
          ' Current is cleared if it pointed at the removed fit; a replacement is chosen after the
          ' loop.
          If ModelFits.Current Is existingModelFit Then
            ModelFits.Current = Nothing
          End If
          existingModelFit.Dispose()
        Else
          Dim newModelFit As ModelFit = modelFitMatch.MatchingNewModelFits.First
          ' When the curves are equal, the existing fit and its results are left untouched.
          If Not existingModelFit.CurveSet.ContainsEqualCurvesAs(newModelFit.CurveSet, False) Then
            'new curves but the same key, reuse the old model fit
            If existingModelFit.IsAccepted Then
              existingModelFit.ChangeFitStatus(FitStatus.Cleared)
            End If
            existingModelFit.ClearResultsForAllModels()
            ' The existing fit takes over the new curve set, and its models are rebuilt with the
            ' possibly updated adjustment settings.
            existingModelFit.UpdateCurveSet(newModelFit.CurveSet)
            existingModelFit.RecreateAllModels(AdjustmentSettings)
            'the new model will go away when we dispose the newModelFits collection
            newModelFit.UpdateCurveSet(Nothing)
          End If
        End If
      Next
    End Using

    ' If every fit was removed, FirstOrDefault yields Nothing and Current stays Nothing.
    If ModelFits.Current Is Nothing Then
      'Current may have been set to Nothing if that model fit was removed so set it to the first model fit
      ModelFits.Current = ModelFits.FirstOrDefault
    End If
  End Sub

  ''' <summary>
  ''' This and the following export and sharing methods only delegate to ModelFits and do nothing
  ''' once it is Nothing, for example after Dispose.
  ''' </summary>
  Public Sub ExportToXML(ByRef section As XmlManagement.XmlSection)
    If ModelFits IsNot Nothing Then
      ModelFits.ExportToXML(section)
    End If
  End Sub

  Public Sub ExportToExcel(ByVal workSheet As X100.SharedModules.ExportToExcel.ExcelWorkSheet)
    If ModelFits IsNot Nothing Then
      ModelFits.ExportToExcel(workSheet)
    End If
  End Sub
  Public Sub ShareData(ByVal itemData As S200.Evaluation.EvaluationManagement.EvaluationItemData, ByVal className As String)
    If ModelFits IsNot Nothing Then
      ModelFits.ShareData(itemData, className)
    End If
  End Sub

  ''' <summary>
  ''' Makes an independent copy by saving into a fresh XML document and the settings' writer, then
  ''' loading a new instance from the same section and reader. Names come from the first fit, or
  ''' Nothing when there are no fits, and preferences are shared.
  ''' </summary>
  Public Function Copy(ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal dataReader As Solrato.Data.EvaluationDataManagement.DataReader) As ScreeningSettings
    Using settings As New S200.Evaluation.EvaluationManagement.EvaluationItemSettings(Util.CreateSection(New System.Xml.XmlDocument))
      Save(settings.Section, settings.Writer)
      Return New ScreeningSettings(settings.Section, settings.Reader, mode, If(ModelFits.ModelFitCount > 0, ModelFits.First.Names, Nothing), dataReader, _preferences)
    End Using
  End Function
End Class

''' <summary>
''' Carries the parameters for one screening setup.
''' </summary>
Public Class ScreeningSetup
  Public Property Name() As String
  Public Property Temperature() As Integer
  Public Property CurveType() As Solrato.Data.EvaluationDataManagement.CurveType
  Public Property SamplesIncluded() As ICollection(Of SampleItem)
  Public Property SamplesExcluded() As String()
  ''' <summary>
  ''' Nullable; Nothing means no Rmax value was given.
  ''' </summary>
  Public Property Rmax() As Double?
End Class
Public Class ScreeningToolStripRenderer
  Inherits ToolStripProfessionalRenderer
  ''' <summary>
  ''' Defaults to the system control colour and can be replaced to change the strip background.
  ''' </summary>
  Public Property BackgroundBrush() As Brush = SystemBrushes.Control
  Protected Overrides Sub OnRenderToolStripBackground(ByVal e As ToolStripRenderEventArgs)
    ' The whole affected area is filled with one brush, so no gradient from the base renderer is
    ' drawn.
    If e IsNot Nothing Then
      e.Graphics.FillRectangle(BackgroundBrush, e.AffectedBounds)
    End If
  End Sub
  Protected Overrides Sub OnRenderToolStripBorder(ByVal e As ToolStripRenderEventArgs)
    'overriding to prevent draw border
  End Sub
End Class
