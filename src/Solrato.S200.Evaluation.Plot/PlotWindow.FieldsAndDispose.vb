' Declares the state of a plot MDI child form and releases its resources when the form is torn
' down. Three select boxes, a tooltip, a hashtable and a context menu with its items are created
' when the form is constructed, before InitializeComponent runs. Selection lists, a cursor
' dictionary and a first-update flag hold working state that starts empty or True. Dispose frees
' the menu items and the settings controls, drops the references and then hands off to the base
' form's Dispose.
Imports Solrato.S200.Evaluation.EvaluationManagement

Partial Friend Class PlotWindow
    Inherits Solrato.S200.Evaluation.EvaluationManagement.MDIChildBaseForm

    ''' <summary>
    ''' All three select boxes are built with the same arguments (1, 0) at construction, so each one
    ''' exists before InitializeComponent runs.
    ''' </summary>
    Private _curveNameSelectBox As New Solrato.S200.Evaluation.Shared.ItemPreviousNextSelectBox(1, 0)
    Private _cycleTypeSelectBox As New Solrato.S200.Evaluation.Shared.ItemPreviousNextSelectBox(1, 0)
    Private _variableValuesSelectBox As New Solrato.S200.Evaluation.Shared.ItemPreviousNextSelectBox(1, 0)
    Dim _tooltip As New ToolTip()
    Dim _chartCurvesToSensorgramCurves As New System.Collections.Hashtable()

    'menu items
    Private _toolsMenu As New ContextMenu()
    Private _colorByMenuItem As New MenuItem()
    Private _tableColumnsToolsMenuItem As New System.Windows.Forms.MenuItem()
    Private _sortMenuItem As New MenuItem()
    Private _mwAdjustmentToolsMenuItem As New System.Windows.Forms.MenuItem()
    Private _xAxisMWAdjustmentToolsMenuItem As New System.Windows.Forms.MenuItem()
    Private _yAxisMWAdjustmentToolsMenuItem As New System.Windows.Forms.MenuItem()
    Private _captureAdjustmentToolsMenuItem As New System.Windows.Forms.MenuItem()
    Private _xAxisCaptureAdjustmentToolsMenuItem As New System.Windows.Forms.MenuItem()
    Private _yAxisCaptureAdjustmentToolsMenuItem As New System.Windows.Forms.MenuItem()
    Private _editAnnotationsMenuItem As New System.Windows.Forms.MenuItem()
    Private _sensitivityMenuItem As New MenuItem()

    ''' <summary>
    ''' These four ArrayLists start empty and are never reassigned in the code shown, so they are
    ''' not expected to be Nothing.
    ''' </summary>
    Private _selectedRowsTag As New ArrayList()
    Private _selectedVariablesValues As New ArrayList()
    Private _selectedCurves As New ArrayList()
    Private _selectedCycles As New ArrayList()
    ''' <summary>
    ''' This dictionary maps Integer keys to chart point items. It starts empty and is not cleared
    ''' by Dispose.
    ''' </summary>
    Private _rankingLinesCursorTable As Generic.Dictionary(Of Integer, BchartLib.bcPointItem) = New Generic.Dictionary(Of Integer, BchartLib.bcPointItem)()
    ''' <summary>
    ''' The flag starts True, so the first value grid update can be told apart from later ones.
    ''' </summary>
    Private _firstValueGridUpdate As Boolean = True

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Disposable Class Resources"
    ''' <summary>
    ''' Disposes owned objects only when disposing is True, which means an explicit Dispose rather
    ''' than finalization. The field references are cleared in both cases.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' The Nothing checks let Dispose run a second time without error, because every field
            ' is set to Nothing below after its first disposal.
            If Not components Is Nothing Then
                components.Dispose()
            End If
            If Not _colorByMenuItem Is Nothing Then
                _colorByMenuItem.Dispose()
            End If
            If Not _tableColumnsToolsMenuItem Is Nothing Then
                _tableColumnsToolsMenuItem.Dispose()
            End If
            If Not _sortMenuItem Is Nothing Then
                _sortMenuItem.Dispose()
            End If
            If Not _mwAdjustmentToolsMenuItem Is Nothing Then
                _mwAdjustmentToolsMenuItem.Dispose()
            End If
            If Not _xAxisMWAdjustmentToolsMenuItem Is Nothing Then
                _xAxisMWAdjustmentToolsMenuItem.Dispose()
            End If
            If Not _yAxisMWAdjustmentToolsMenuItem Is Nothing Then
                _yAxisMWAdjustmentToolsMenuItem.Dispose()
            End If
            If Not _captureAdjustmentToolsMenuItem Is Nothing Then
                _captureAdjustmentToolsMenuItem.Dispose()
            End If
            If Not _xAxisCaptureAdjustmentToolsMenuItem Is Nothing Then
                _xAxisCaptureAdjustmentToolsMenuItem.Dispose()
            End If
            If Not _yAxisCaptureAdjustmentToolsMenuItem Is Nothing Then
                _yAxisCaptureAdjustmentToolsMenuItem.Dispose()
            End If
            If Not _editAnnotationsMenuItem Is Nothing Then
                _editAnnotationsMenuItem.Dispose()
            End If
            If Not _sensitivityMenuItem Is Nothing Then
                _sensitivityMenuItem.Dispose()
            End If
            ' _rankingCutOffTabPage and _fitTabPage are disposed before _settingsTabControl.
            ' Disposing the control first could also dispose pages it still contains, and those
            ' pages are then disposed again.
            If Not _rankingCutOffTabPage Is Nothing Then
                _rankingCutOffTabPage.Dispose()
            End If
            If Not _fitTabPage Is Nothing Then
                _fitTabPage.Dispose()
            End If
            If Not _settingsTabControl Is Nothing Then
                _settingsTabControl.Dispose()
            End If
        End If
        ' Clearing these fields sits outside the disposing check, so finalization also drops the
        ' references, and any later Dispose call finds Nothing and skips the item.
        _colorByMenuItem = Nothing
        _tableColumnsToolsMenuItem = Nothing
        _sortMenuItem = Nothing
        _mwAdjustmentToolsMenuItem = Nothing
        _xAxisMWAdjustmentToolsMenuItem = Nothing
        _yAxisMWAdjustmentToolsMenuItem = Nothing
        _captureAdjustmentToolsMenuItem = Nothing
        _xAxisCaptureAdjustmentToolsMenuItem = Nothing
        _yAxisCaptureAdjustmentToolsMenuItem = Nothing
        _editAnnotationsMenuItem = Nothing
        _sensitivityMenuItem = Nothing
        _rankingCutOffTabPage = Nothing
        _fitTabPage = Nothing
        _settingsTabControl = Nothing
        ' The base form is disposed last, after this form's own members have been released.
        MyBase.Dispose(disposing)
    End Sub
#End Region

    ''' <summary>
    ''' Because these fields are WithEvents, any handler declared with a Handles clause on them is
    ''' attached whenever a new instance is assigned to the field.
    ''' </summary>
    Private WithEvents _cycleTypesItemPreviousNext As Solrato.S200.Evaluation.Shared.ItemPreviousNext
    Private WithEvents _curveNamesItemPreviousNext As Solrato.S200.Evaluation.Shared.ItemPreviousNext
    Private WithEvents _variableValuesItemPreviousNext As Solrato.S200.Evaluation.Shared.ItemPreviousNext

    'menu control
    Private WithEvents _toolMenuButton As Solrato.X100.SharedModules.MenuButton
    Private WithEvents _itemPreviousNextPanel As System.Windows.Forms.Panel
    Private WithEvents _mainPanel As System.Windows.Forms.Panel
    Private WithEvents _valueGridControl As Syncfusion.Windows.Forms.Grid.GridControl
    Private WithEvents _footerPanel As System.Windows.Forms.Panel
    Private WithEvents modalFormFooter As Solrato.S200.Evaluation.Plot.ModalFormFooterControl

    ''' <summary>
    ''' Starts as False, so the form is treated as not closing until code sets it.
    ''' </summary>
    Private isClosing As Boolean = False

    ' Required by the Windows Form Designer

End Class
