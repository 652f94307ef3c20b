Option Explicit On 
Option Strict On

Imports Solrato.X100.SharedModules.Grid
Imports Syncfusion.Windows.Forms.Grid
Imports Solrato.Framework
Imports Solrato.ExceptionManagement

''' -----------------------------------------------------------------------------
''' <summary>
''' ReportPointGridUserControl is the usercontrol of report point table form
''' Also the grid properties and grid related formatting also happens here
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Friend Class ReportPointGridUserControl : Inherits System.Windows.Forms.UserControl
#Region "Private Fields"
    Private WithEvents _reportPointTableForm As ReportPointTableForm
    ''' <summary>
    ''' Set only by Init. FormatGrid uses it without a null check, so Init must come before any
    ''' formatting.
    ''' </summary>
    Private _gridWrapper As GridDataBoundWrapper
    Private _onlyOneFileIsOpened As Boolean
    ''' <summary>
    ''' FormatGrid sets up the filename sort only when this is at least 2.
    ''' </summary>
    Private _noOfDisplayedColumns As Integer
    ' This flag is used to indicate first initialization 
    Private _firstInitialization As Boolean = True
#End Region 'Private Fields

#Region "Private Constants"
    ''' <summary>
    ''' This column is hidden in FormatGrid.
    ''' </summary>
    Private Const COL_FIRST As Integer = 0
    Private Const COL_FILE As Integer = 1

    '''<summary>
    '''height for the first header
    '''</summary>
    Private Const HEIGHT_FIRST_HEADER As Integer = 27

    '''<summary>
    '''Default column width in pixel
    '''</summary>
    Private Const DEFAULT_COLUMN_WIDTH As Integer = 120
#End Region 'Private Constants

#Region "Constructors"
    ''' <summary>
    ''' constructor
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#End Region 'Constructors

#Region "Public and Internal Methods"
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Is called to initialize the user control.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Friend Sub Init(ByVal gridWrapper As GridDataBoundWrapper, ByVal onlyOnefileIsOpened As Boolean, ByVal noOfDisplayedColumns As Integer)
        ' These fields must be set before FormatGrid runs, because it reads the wrapper and the
        ' displayed column count.
        Me._gridWrapper = gridWrapper
        Me._onlyOneFileIsOpened = onlyOnefileIsOpened
        Me._noOfDisplayedColumns = noOfDisplayedColumns
        ' Call the formatting methods
        FormatGrid()
    End Sub

#End Region 'Public and Internal Methods

#Region "Private Methods"
    ''' <summary>
    ''' FormatGrid will initialise the grid properties corresponds to the grid wrapper 
    ''' </summary>
    Private Sub FormatGrid()

        ' Get the grid wrapper, changes will be written into table automatically
        Dim theGridWrapper As GridDataBoundWrapper = Me._gridWrapper

        ' we have to set yellowing disabled before any other formatting is done
        ' because this has to be done on VirtualMode.
        theGridWrapper.RemoveYellowishColorToneInHeaders()

        ' Table model is fix no rows should be added
        theGridWrapper.EnableAddNewRow(False)
        ' Set grid boundarys visible
        theGridWrapper.SetBorderStyle(BorderStyle.FixedSingle)
        ' Set background colour to white
        theGridWrapper.SetBackgroundColour(Color.White)
        ' Set Frozen Row
        theGridWrapper.SetFrozenRows(2)
        ' Set Drag and Drop
        theGridWrapper.DisableDragAndDrop()
        ' Set the sort behaviour
        theGridWrapper.SetSortBehavior(GridSortBehavior.SingleClick)
        ' Hide the first column
        theGridWrapper.HideColumn(COL_FIRST)
        ' Set the frozen column count
        theGridWrapper.SetFrozenColumns(3)
        ' Set left button for selection
        theGridWrapper.SetLeftButtonForSelection()
        ' Set resize to fit defined
        theGridWrapper.AllowResizeToFit(True)
        'Set the height for first row
        theGridWrapper.SetRowHeight(HEIGHT_FIRST_HEADER, 0)
        'Do not Allow the active Cell
        theGridWrapper.GridCellActivateActionNone()

        ' The sort setup runs only with at least two displayed columns. Otherwise no initial
        ' filename sort is prepared.
        If Me._noOfDisplayedColumns >= 2 Then
            ' to make the filename sortable the indizes in the sortable list have
            ' to be set initially with the col<--> tageindex function
            ' otherwise sorting will not work (Sort is based on the tagindex)
            ' Sort by filename Ascending
            theGridWrapper.UpdateTagSortingHashtable(2, False, System.ComponentModel.ListSortDirection.Ascending)
            ' This reads the hashtable filled by the previous call, so these two calls must keep
            ' their order.
            theGridWrapper.SetSortingTagsOfColumnsFormHashtable(2)
        End If
        'Set that only rows can be Copied 
        theGridWrapper.SetToCopyRowsAndHeaders()
        'Check the first initialization
        If _firstInitialization Then
            'Delegate for column sorting
            theGridWrapper.EventColumnSortHandler()
            'Delegate right clicking context menu
            theGridWrapper.EventShowContextMenu()
            'Delegate for selectionMode
            theGridWrapper.EventSetViewStyle()
            'Delegate of resizing the columns on double click
            theGridWrapper.EventResizeColumnOnDblClickOnHeader()
            'Delegate cancel of clearing the cell
            theGridWrapper.EventCancelClear()
            ' Cleared after the first pass, so a later Init call reruns the formatting but skips
            ' the event wiring in the block above.
            _firstInitialization = False
        End If

        ' "G4" is the .NET general format with four significant digits. For example, 12.3456 shows
        ' as 12.35 and 0.000123456 as 0.0001235.
        theGridWrapper.NumericalDecimalRoundOff = "G4"

    End Sub

    ''' <summary>
    ''' This event is called if the user tries to change the row height.
    ''' It will be canceled to forbid the changing of the row height.
    ''' </summary>
    Private Sub _reportPointGrid_ResizingRows(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridResizingRowsEventArgs) Handles _reportPointGrid.ResizingRows
        Try
            ' Cancel any attempt to change the row height
            e.Cancel = True
        Catch ex As Exception
            ' Errors are shown to the user against the parent form instead of leaving the grid
            ' event.
            ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try
    End Sub
#End Region 'Private Methods

End Class
