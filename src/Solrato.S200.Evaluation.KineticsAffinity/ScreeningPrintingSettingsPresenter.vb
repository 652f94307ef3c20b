''' <summary>
''' Presents a ScreeningPrintingSettingsModel to a printing view. Each interface property reads or
''' writes the matching model field, so the model is the only store of the settings, and Model must
''' be assigned before any of them is used. Assigning View links the view back to this presenter and
''' then asks it to sync, so the view can pull the current values. FilteredFitSet turns the
''' CurvesToPrint flags into one combined set of fits drawn from the given kinetic data.
''' </summary>
Public Class ScreeningPrintingSettingsPresenter
    Implements IScreeningPrintingSettingsPresenter

#Region "1. Constructors"

    ''' <summary>
    ''' The flag is kept for the whole lifetime of the presenter, and only
    ''' IncludeResponceConcentrationEnabled reports it.
    ''' </summary>
    Public Sub New(includeFittedCurveSelectionEnabled As Boolean)
        _includeFittedCurveSelectionEnabled = includeFittedCurveSelectionEnabled
    End Sub

#End Region

#Region "2. Properties"

    Private _view As IScreeningPrintingView
    Private _includeFittedCurveSelectionEnabled As Boolean

    ''' <summary>
    ''' Has no default value, and every pass-through property below dereferences it, so reading or
    ''' writing a setting before Model is set throws a NullReferenceException.
    ''' </summary>
    Public Property Model As ScreeningPrintingSettingsModel

    Public Property View As IScreeningPrintingView
        Get
            Return _view
        End Get
        Set(ByVal aValue As IScreeningPrintingView)
            _view = aValue
            ' The presenter is stored before Sync runs, so the view can read settings back through
            ' it during the sync; assigning Nothing just detaches the view and syncs nothing.
            If (_view IsNot Nothing) Then
                _view.Presenter = Me
                _view.Sync()
            End If
        End Set
    End Property

    Public Property CurvesToPrint As CurveSelection Implements IScreeningPrintingSettingsPresenter.CurvesToPrint
        Get
            Return Model.CurvesToPrint
        End Get
        Set(ByVal value As CurveSelection)
            Model.CurvesToPrint = value
        End Set
    End Property

    Public Property IncludeDataTable As Boolean Implements IScreeningPrintingSettingsPresenter.IncludeDataTable
        Get
            Return Model.IncludeDataTable
        End Get
        Set(ByVal value As Boolean)
            Model.IncludeDataTable = value
        End Set
    End Property

    Public Property IncludeFileInformation As Boolean Implements IScreeningPrintingSettingsPresenter.IncludeFileInformation
        Get
            Return Model.IncludeFileInformation
        End Get
        Set(ByVal value As Boolean)
            Model.IncludeFileInformation = value
        End Set
    End Property

    ''' <summary>
    ''' Maps to the model's IncludeResponceContentationPlot field, whose name differs from this
    ''' property's.
    ''' </summary>
    Public Property IncludeResponceConcentration As Boolean Implements IScreeningPrintingSettingsPresenter.IncludeResponceConcentration
        Get
            Return Model.IncludeResponceContentationPlot
        End Get
        Set(ByVal value As Boolean)
            Model.IncludeResponceContentationPlot = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the flag fixed at construction; the setter ignores any value, so the view cannot
    ''' change whether this option is available.
    ''' </summary>
    Public Property IncludeResponceConcentrationEnabled As Boolean Implements IScreeningPrintingSettingsPresenter.IncludeResponceConcentrationEnabled
        Get
            Return _includeFittedCurveSelectionEnabled
        End Get
        Set(value As Boolean)
            ' nop
        End Set
    End Property

    Public Property IncludeKeywordTable As Boolean Implements IScreeningPrintingSettingsPresenter.IncludeKeywordTable
        Get
            Return Model.IncludeKeywordTable
        End Get
        Set(ByVal value As Boolean)
            Model.IncludeKeywordTable = value
        End Set
    End Property

    Public Property IncludeResultAndParameters As Boolean Implements IScreeningPrintingSettingsPresenter.IncludeResultAndParameters
        Get
            Return Model.IncludeResultAndParameters
        End Get
        Set(ByVal value As Boolean)
            Model.IncludeResultAndParameters = value
        End Set
    End Property

    Public Property IncludeSensorgram As Boolean Implements IScreeningPrintingSettingsPresenter.IncludeSensorgram
        Get
            Return Model.IncludeSensorgram
        End Get
        Set(ByVal value As Boolean)
            Model.IncludeSensorgram = value
        End Set
    End Property

    Public Property IncludeTableWithIncludedCurves As Boolean Implements IScreeningPrintingSettingsPresenter.IncludeTableWithIncludedCurves
        Get
            Return Model.IncludeTableWithIncludedCurves
        End Get
        Set(ByVal value As Boolean)
            Model.IncludeTableWithIncludedCurves = value
        End Set
    End Property

    Public Property IncludeThumbnails As Boolean Implements IScreeningPrintingSettingsPresenter.IncludeThumbnails
        Get
            Return Model.IncludeThumbnails
        End Get
        Set(ByVal value As Boolean)
            Model.IncludeThumbnails = value
        End Set
    End Property

    Public Property SelectedPrinter As String Implements IScreeningPrintingSettingsPresenter.SelectedPrinter
        Get
            Return Model.SelectedPrinter
        End Get
        Set(ByVal value As String)
            Model.SelectedPrinter = value
        End Set
    End Property

#End Region

#Region "3. Public functions"

    ''' <summary>
    ''' create a list of fits to be printed
    ''' </summary>
    ''' <param name="kineticData">fits</param>
    ''' <returns>given fits filtered by the Curves to print and other curve settings</returns>
    ''' <remarks></remarks>
    Public Function FilteredFitSet(kineticData As IKineticData) As IEnumerable(Of ModelFit)
        ' Starts from an empty list so each Union below has something to join onto; with none of
        ' the tested flags set, the result stays empty.
        Dim fitSets As IEnumerable(Of ModelFit) = New List(Of ModelFit)


        ' Each bitwise test passes only when every bit of the flag is present, so the flags
        ' combine: for example, CurvesToPrint = Accepted Or Flagged runs just the second and fifth
        ' queries and joins their results.
        If (CurvesToPrint And CurveSelection.Cleared) = CurveSelection.Cleared Then
            fitSets = fitSets.Union(kineticData.FitsQuery(True, False, False, Nothing))
        End If

        If (CurvesToPrint And CurveSelection.Accepted) = CurveSelection.Accepted Then
            fitSets = fitSets.Union(kineticData.FitsQuery(True, False, True, Nothing))
        End If

        If (CurvesToPrint And CurveSelection.Rejected) = CurveSelection.Rejected Then
            fitSets = fitSets.Union(kineticData.FitsQuery(False, False, False, Nothing))
        End If

        ' This query sets only the fourth argument and leaves the first three as Nothing, unlike
        ' the other four calls.
        If (CurvesToPrint And CurveSelection.OnlySelected) = CurveSelection.OnlySelected Then
            fitSets = fitSets.Union(kineticData.FitsQuery(Nothing, Nothing, Nothing, True))
        End If

        If (CurvesToPrint And CurveSelection.Flagged) = CurveSelection.Flagged Then
            fitSets = fitSets.Union(kineticData.FitsQuery(True, True, False, Nothing))
        End If

        ' A fit matched by several flags appears once, since Union and Distinct compare by default
        ' equality; the chain is deferred and is evaluated when the caller enumerates it, though
        ' each FitsQuery call has already been made above.
        fitSets = fitSets.Distinct()

        Return fitSets
    End Function

#End Region

End Class
