' Defines the contracts that connect the kinetics and affinity evaluation. View interfaces expose
' charts, grids and QC controls to the code driving them. IKineticData exposes the ModelFit
' collection with filtering, sorting, selection and status changes. Settings interfaces cover
' adjustment, cuts, printing, thumbnails and detail layout. The export provider persists through
' XmlSection with one pair of calls for a model section and one for a method, and the printing
' view holds its presenter and refreshes through Sync.
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.XmlManagement

Public Interface IKineticAndAffinityFitView
    ReadOnly Property ResidualsChart() As KinChartControl
    ''' <summary>
    ''' The view only receives these write-only flags; callers cannot read them back.
    ''' </summary>
    WriteOnly Property ShowQCTabPage() As Boolean
    Sub SetChartMode(ByVal mode As EnumsAndHelp.KineticsAffinityMode)
    Sub ShowExportDataGrid(ByVal show As Boolean)
    Function CreateGraphics() As Graphics
    ReadOnly Property Chart() As KinChartControl
    ReadOnly Property Sensogram() As KinChartControl
    ReadOnly Property ParametersGrid() As Syncfusion.Windows.Forms.Grid.GridControl
    ReadOnly Property ReportGrid() As Syncfusion.Windows.Forms.Grid.GridControl
    ReadOnly Property ExportDataGrid() As Syncfusion.Windows.Forms.Grid.GridControl
    WriteOnly Property ShowResidualsTab() As Boolean
    ''' <summary>
    ''' This is a default property, so a view v can be indexed directly as v(0) to reach a QC result
    ''' control.
    ''' </summary>
    Default ReadOnly Property QCResultControl(ByVal index As Integer) As QCResultControl
End Interface

Public Interface IFitView
    Function FindParentForm() As Form
    ReadOnly Property Chart() As KinChartControl
    ReadOnly Property IsVisible() As Boolean
End Interface

Public Interface IFitModelView
    ''' <summary>
    ''' Gives fitting code the view to draw into and a progress text it can read and set. It exposes
    ''' the accept and abort choices as read-only flags.
    ''' </summary>
    ReadOnly Property FitControl() As IFitView
    Property ProgressLabelText() As String
    ReadOnly Property AcceptFit() As Boolean
    ReadOnly Property AbortFit() As Boolean
End Interface

Public Interface IPlotColumnSettings
    Function GetValues(ByVal modelFits As IEnumerable(Of ModelFit)) As IEnumerable(Of String)
    Property DisplayDataPointLabels() As Boolean
End Interface

Public Interface IKineticData
    ReadOnly Property ModelFitCount() As Integer

    ReadOnly Property ModelFits() As ModelFit()

    Property Annotations() As List(Of Annotation)

    ReadOnly Property MarkerNames() As String()

    Property Current() As ModelFit

    Property Selection() As IEnumerable(Of ModelFit)

    ''' <summary>
    ''' All four filters are optional tri-state Nullable(Of Boolean) values defaulting to Nothing,
    ''' so FitsQuery() with no arguments resolves to this overload. The other overloads are chosen
    ''' by passing an ApplyTo or a TableMode.
    ''' </summary>
    Function FitsQuery(Optional ByVal isIncluded As System.Nullable(Of Boolean) = Nothing, _
                       Optional ByVal isFlagged As System.Nullable(Of Boolean) = Nothing, _
                       Optional ByVal isAccepted As System.Nullable(Of Boolean) = Nothing, _
                       Optional ByVal isSelected As System.Nullable(Of Boolean) = Nothing) As IEnumerable(Of ModelFit)

    Function FitsQuery(ByVal applyTo As ApplyTo, Optional ByVal fitPending As System.Nullable(Of Boolean) = Nothing) As IEnumerable(Of ModelFit)

    Function FitsQuery(ByVal tableMode As TableMode) As IEnumerable(Of ModelFit)

    Function HasExcludedOrUncheckedFits() As Boolean

    Function ModelFitAtPos(ByVal index As Integer) As ModelFit

    Sub Arrange(ByVal type As ColumnDefinition)

    ''' <summary>
    ''' Returns the current primary and secondary sort keys and directions through four ByRef
    ''' arguments, whereas Arrange takes a single ColumnDefinition.
    ''' </summary>
    Sub GetCurrentArrange(ByRef primaryType As ColumnDefinition, ByRef primaryIsAscending As Boolean, ByRef secondaryType As ColumnDefinition, ByRef secondaryIsAscending As Boolean)

    Sub IncludeAllFits()

    ''' <summary>
    ''' Takes a sequential FitStatus, not CurveSelection flags, and returns the affected fits as a
    ''' sequence.
    ''' </summary>
    Function ChangeSelectionsStatus(ByVal changeType As FitStatus) As IEnumerable(Of ModelFit)

    Function ModelFitFromId(ByVal id As Integer) As ModelFit

    ReadOnly Property CutSettings() As MasterCutSettings

    ReadOnly Property Filter() As ModelFitFilter

    Function MoveToVisible() As Boolean

End Interface

''' <summary>
''' Copying is offered twice: through ICloneable.Clone, which returns Object and needs a cast, and
''' through CopyTo, which fills an existing instance.
''' </summary>
Friend Interface IAdjustmentSettings
    Inherits System.ICloneable

    Property AdjustmentEnabled() As Boolean

    Property AdjustmentForControls() As [Shared].AdjustmentForControls

    Property PositiveControlName() As String

    Property Model() As [Shared].Model

    ReadOnly Property ModelName() As String

    ReadOnly Property CurveNames() As String()

    ReadOnly Property NumberOfResultFiles() As Integer

    ReadOnly Property XAxisName() As String

    ReadOnly Property YAxisName() As String

    ReadOnly Property YAxisFormat() As String

    Sub ApplyAdjustment()

    Function CalculateAdjustedRmax(ByVal constRmax As Double, ByVal fileNumber As Integer, ByVal curveName As String, ByVal molecularWeight As Double, ByVal averageCycleNumber As Double) As AdjustmentResults

    Sub CopyTo(ByVal adjustmentSettings As IAdjustmentSettings)
End Interface

''' <summary>
''' Cuts are kept per subset index as string arrays. DoSubsetSectionExist lets a caller check for a
''' subset's section before calling GetCuts, and ClearCuts targets one subset only.
''' </summary>
Friend Interface ICutSettings
    Function DoSubsetSectionExist(ByVal subsetIndex As Integer) As Boolean

    Function GetCuts(ByVal subsetIndex As Integer) As String()

    Sub SetCuts(ByVal subsetIndex As Integer, ByVal cuts() As String)

    Sub ClearCuts(ByVal subsetIndex As Integer)

End Interface

Public Interface IScreeningPrintingView
    Sub Sync()
    ''' <summary>
    ''' The view keeps its presenter here; Sync is its only other member.
    ''' </summary>
    Property Presenter() As IScreeningPrintingSettingsPresenter
End Interface

Public Interface IScreeningPrintingSettingsPresenter
    ''' <summary>
    ''' CurveSelection is a flags enum, so several curve states can be requested at once, such as
    ''' Flagged Or Accepted.
    ''' </summary>
    Property CurvesToPrint() As CurveSelection
    Property IncludeFileInformation() As Boolean
    Property IncludeKeywordTable() As Boolean
    Property IncludeThumbnails() As Boolean
    Property IncludeDataTable() As Boolean
    Property IncludeTableWithIncludedCurves() As Boolean
    Property IncludeResultAndParameters() As Boolean
    Property IncludeSensorgram() As Boolean
    Property IncludeResponceConcentration() As Boolean
    Property IncludeResponceConcentrationEnabled() As Boolean
    Property SelectedPrinter() As String
End Interface

Public Interface IThumbnail
    Property Settings() As ThumbnailSettings
    Property Fit() As ModelFit
    ReadOnly Property ShowTooltip() As Boolean
    Sub UpdateDataHasChanged()
End Interface

Public Interface IDetailsViewSettings
    Property SensorgramExpanderSetting() As ExpanderSetting
    Property BlanksExpanderSetting() As ExpanderSetting
    Property ConcentrationResponceExpanderSettings() As ExpanderSetting
    Property IncludedCurvesExpanderSettings() As ExpanderSetting
    Property ReportResultExpanderSettings() As ExpanderSetting
    Property ReportResultTabSetting() As TabControlSetting
    Property DisplayResultIndicatorsInChart() As Boolean
End Interface

Public Interface IKineticsAffinityResults
    ReadOnly Property CurveSet() As CurveSetItem
    ReadOnly Property Fits() As List(Of ModelBase)
    ReadOnly Property Icon() As Icon
    ReadOnly Property ClassDisplayName() As String
    ReadOnly Property Names() As ItemAndEvaluationName
    ReadOnly Property ResponseUnit() As String
    ReadOnly Property AnnotationMappings() As Dictionary(Of Annotation, Comment)
    Sub CloseView()
End Interface

Public Interface ICustomizeDataForExportProvider
    ReadOnly Property IsDataForExportGridAvailable() As Boolean
    ''' <summary>
    ''' Init receives the parameter and report grids once. The export grid is passed to each
    ''' UpdateDataForExportGrid call together with the curve set and mode, and that call reports a
    ''' Boolean result.
    ''' </summary>
    Sub Init(ByVal parametersGrid As Syncfusion.Windows.Forms.Grid.GridControl, ByVal reportGrid As Syncfusion.Windows.Forms.Grid.GridControl)
    Function UpdateDataForExportGrid(ByVal exportDataGrid As Syncfusion.Windows.Forms.Grid.GridControl, ByVal curveSet As CurveSetItem, ByVal mode As EnumsAndHelp.KineticsAffinityMode) As Boolean
    Function GetColumnsDefinition(ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal modelFits As ModelBase) As ExportDataColumnDefinitionList
    Sub ApplyColumnDefinitions()
    ''' <summary>
    ''' Save and Open work on a model section, while SaveToMethod and OpenFromMethod work on a
    ''' method section. Both reading calls also take the mode and the fit.
    ''' </summary>
    Sub Save(ByVal modelSection As XmlSection)
    Sub SaveToMethod(ByVal section As XmlSection)
    Sub OpenFromMethod(ByVal section As XmlSection, ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal fit As ModelBase)
    Sub Open(ByVal modelSection As XmlSection, ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal fitBase As ModelBase)
    ''' <summary>
    ''' Returns the interface type, so callers need no cast, unlike ICloneable.Clone.
    ''' </summary>
    Function Clone() As ICustomizeDataForExportProvider
    Function GetParameterCount() As Integer
    ''' <summary>
    ''' The preview generator is passed ByRef, so an implementation may replace the caller's
    ''' instance as well as write into it.
    ''' </summary>
    Sub ToPreview(ByRef txtGen As EvalItemPreviewGenerator)
End Interface
