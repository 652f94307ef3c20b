' A modal dialog lets the user change the color and line width of each entry in a list of
' appearance settings, one grid row per entry, and reports back only the entries that changed.
' DoModal stores the caller's input and output lists, clears the output, builds the grid and shows
' the dialog; the OK button runs CollectOutput, which compares each row with its input entry and
' appends a new AppearanceSettings for rows that differ. A row's color lives in the cell Tag, not
' the cell value: PopulateGrid and the drop-down renderer's CloseUp write it, and the renderer's
' Draw and CollectOutput read it. AppearanceSettings is an immutable value whose equality, hash
' and text all come from one composed key. AppearanceSettingsList adds items only through
' AddOrReplace, so it holds at most one item per ObjectType and ChartId pair.
Imports System.Collections.Generic
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.Windows.Forms

Imports Solrato.X100.SharedModules.Grid
Imports Syncfusion.Windows.Forms.Grid

Friend Class AppearanceForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Column 0 is hidden in InitGridSettings; column 1 is also hidden and serves as the redirect
    ''' target that keeps the read-only name column from becoming the current cell.
    ''' </summary>
    Private Const _HIDDEN_COLUMN As Integer = 1
    Private Const _NAME_COLUMN As Integer = 2
    Private Const _COLOR_COLUMN As Integer = 3
    Private Const _WIDTH_COLUMN As Integer = 4

    ''' <summary>
    ''' ColCount is the highest column index, because data columns are numbered from 1.
    ''' </summary>
    Private Const _COLUMN_COUNT As Integer = _WIDTH_COLUMN

    ''' <summary>
    ''' Set while the grid is filled by code so the current-cell handlers return early instead of
    ''' acting on those changes.
    ''' </summary>
    Private _ignoreGridEvents As Boolean
    Private _inputSettings As List(Of AppearanceSettings)
    ''' <summary>
    ''' Owned by the caller; the dialog clears it and only appends to it.
    ''' </summary>
    Private _modifiedSettings As List(Of AppearanceSettings)

    ''' <summary>
    ''' Both lists must be non-null. The output list is cleared first, so it stays empty unless OK
    ''' runs CollectOutput.
    ''' </summary>
    Public Function DoModal(ByVal owner As Form, ByVal inputSettings As List(Of AppearanceSettings), ByVal modifiedSettings As List(Of AppearanceSettings)) As DialogResult
        Me.Icon = owner.Icon
        Me._inputSettings = inputSettings
        Me._modifiedSettings = modifiedSettings
        Me._modifiedSettings.Clear()

        Me.LoadDataIntoGrid()

        Return Me.ShowDialog(owner)
    End Function

    Private Shared Sub InitGridSettings(ByVal grid As Syncfusion.Windows.Forms.Grid.GridControl)
        Dim wrapper As New GridWrapper(grid, Nothing)
        wrapper.RemoveYellowishColorToneInHeaders()
        wrapper.AddCopyPasteMenu(grid.ContextMenu, True, False, False, False, True)
        wrapper.ColumnsResizePreventZeroSizeColumns = True

        grid.Model.Properties.BackgroundColor = Color.White
        With grid
            ' Rows are made two pixels taller than the grid's default height.
            .DefaultRowHeight = .DefaultRowHeight + 2
        End With
        grid.BorderStyle = BorderStyle.FixedSingle
        grid.NumberedColHeaders = False
        grid.Cols.Hidden(0) = True
        grid.CommandStack.Enabled = False
        grid.SelectCellsMouseButtonsMask = MouseButtons.Left
        grid.VerticalThumbTrack = True
        grid.HorizontalThumbTrack = True
        grid.ActivateCurrentCellBehavior = GridCellActivateAction.None
        ' Removes cell selection from the grid's mouse controller.
        grid.ControllerOptions = grid.ControllerOptions And (Not GridControllerOptions.SelectCells)
        grid.AllowDragSelectedCols = False
        grid.AllowDragSelectedRows = False
        grid.AllowDrop = False
        grid.WantTabKey = False
        grid.ListBoxSelectionMode = SelectionMode.MultiExtended
        grid.AllowSelection = GridSelectionFlags.Row Or GridSelectionFlags.Table Or GridSelectionFlags.Cell Or GridSelectionFlags.Multiple Or GridSelectionFlags.Shift Or GridSelectionFlags.Keyboard Or GridSelectionFlags.AlphaBlend

        ' These names are the CellType strings assigned in LoadDataIntoGrid, so they must stay in
        ' sync.
        grid.CellModels.Add("SortColumnHeader", New GridSortColumnHeaderCellModel(grid.Model))
        grid.CellModels.Add("ColorComboBox", New ColorComboBoxCellModel(grid.Model))
    End Sub

    Private Sub LoadDataIntoGrid()
        ' A new menu is created on each load and registered in components so it is disposed with
        ' the form. It must exist before InitGridSettings runs, because AddCopyPasteMenu fills
        ' grid.ContextMenu.
        Me._grid.ContextMenu = New ContextMenu()
        If components Is Nothing Then
            components = New System.ComponentModel.Container
        End If
        components.Add(Me._grid.ContextMenu)

        ' The width choices are the enum member names. CollectOutput turns the chosen text back
        ' into a value with Enum.Parse, so the choice list and the enum must keep matching.
        Dim widthCoillection As New StringCollection()
        widthCoillection.AddRange([Enum].GetNames(GetType(AppearanceWidth)).ToArray())

        Me._grid.BeginUpdate()
        Me._ignoreGridEvents = True
        Try
            InitGridSettings(Me._grid)

            Me._grid.ColCount = _COLUMN_COUNT
            Me._grid.Cols.Hidden(_HIDDEN_COLUMN) = True

            Me._grid(0, _NAME_COLUMN).Text = "Name"
            Me._grid.ColStyles(_NAME_COLUMN).CellType = "Static"
            Me._grid.ColWidths(_NAME_COLUMN) = 240

            Me._grid(0, _COLOR_COLUMN).Text = "Color"
            Me._grid.ColStyles(_COLOR_COLUMN).CellType = "ColorComboBox"
            Me._grid.ColWidths(_COLOR_COLUMN) = 175

            Me._grid(0, _WIDTH_COLUMN).Text = "Width"
            Me._grid.ColStyles(_WIDTH_COLUMN).CellType = "ComboBox"
            Me._grid.ColStyles(_WIDTH_COLUMN).ChoiceList = widthCoillection
            ' Exclusive choices keep free text out of the cell, since Enum.Parse would throw on
            ' it.
            Me._grid.ColStyles(_WIDTH_COLUMN).ExclusiveChoiceList = True
            Me._grid.ColWidths(_WIDTH_COLUMN) = 80

            Me.UpdateGrid()
        Finally
            Me._grid.EndUpdate()
            Me._grid.Refresh()
            Me._ignoreGridEvents = False
        End Try
    End Sub

    Private Sub UpdateGrid()
        Me._grid.BeginUpdate()
        Me._ignoreGridEvents = True
        Try
            Me.PopulateGrid()
        Finally
            Me._grid.EndUpdate()
            Me._grid.Refresh()
            Me._ignoreGridEvents = False
        End Try
    End Sub

    Private Sub PopulateGrid()
        Me._grid.Selections.Clear()

        ' Row 0 is the header, so row r shows input item r - 1. For example, three settings give
        ' RowCount 3, with rows 1 to 3 showing items 0 to 2.
        Me._grid.RowCount = Me._inputSettings.Count
        For rowIndex As Integer = 1 To Me._inputSettings.Count
            Dim settings = Me._inputSettings(rowIndex - 1)

            Me._grid.RowStyles(rowIndex).VerticalAlignment = GridVerticalAlignment.Middle
            Me._grid(rowIndex, _NAME_COLUMN).CellValue = settings.Name
            ' The color goes into Tag because the ColorComboBox renderer draws from Tag and its
            ' drop-down writes back to Tag.
            Me._grid(rowIndex, _COLOR_COLUMN).Tag = settings.Color
            ' Width is stored as the enum member name, for example "Medium", to match the choice
            ' list.
            Me._grid(rowIndex, _WIDTH_COLUMN).CellValue = settings.Width.ToString()
        Next
    End Sub

    ''' <summary>
    ''' Relies on the row order still matching _inputSettings as PopulateGrid wrote it. A row whose
    ''' color and width both equal the input produces no output, and each new item gets its color
    ''' normalized by the AppearanceSettings constructor.
    ''' </summary>
    Private Sub CollectOutput()
        For rowIndex As Integer = 1 To Me._inputSettings.Count
            Dim settings = Me._inputSettings(rowIndex - 1)
            Dim newColor = CType(Me._grid(rowIndex, _COLOR_COLUMN).Tag, Color)
            ' Enum.Parse throws if the text is not a member name; the OK handler catches this, so
            ' DialogResult is not set.
            Dim newWidth = CType([Enum].Parse(GetType(AppearanceWidth), Me._grid(rowIndex, _WIDTH_COLUMN).Text), AppearanceWidth)
            If newColor <> settings.Color OrElse _
               newWidth <> settings.Width Then
                Me._modifiedSettings.Add(New AppearanceSettings(settings.ObjectType, settings.ChartId, settings.Name, newColor, newWidth))
            End If
        Next
    End Sub

#Region "Form events"

    Private Sub _helpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.CurveAppearance)
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog( _
                            Me.FindForm(), _
                            ex)
        End Try
    End Sub

    Private Sub _grid_CurrentCellActivating(ByVal sender As Object, ByVal e As GridCurrentCellActivatingEventArgs) Handles _grid.CurrentCellActivating
        Try
            If Me._ignoreGridEvents Then
                Exit Sub
            End If

            ' Activating the name column is redirected to the hidden column, so names cannot be
            ' edited.
            If e.ColIndex = _NAME_COLUMN Then
                e.ColIndex = _HIDDEN_COLUMN
            End If
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog( _
                            Me.FindForm(), _
                            ex)
        End Try
    End Sub

    Private Sub _grid_CurrentCellMoving(ByVal sender As Object, ByVal e As GridCurrentCellMovingEventArgs) Handles _grid.CurrentCellMoving
        Try
            If Me._ignoreGridEvents Then
                Exit Sub
            End If

            ' Keyboard or mouse moves onto the name column are redirected the same way as
            ' activation.
            If e.ColIndex = _NAME_COLUMN Then
                e.ColIndex = _HIDDEN_COLUMN
            End If
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog( _
                            Me.FindForm(), _
                            ex)
        End Try
    End Sub

    Private Sub _grid_CurrentCellDeleting(ByVal sender As Object, ByVal e As GridClearingCellsEventArgs) Handles _grid.ClearingCells
        Try
            If Me._ignoreGridEvents Then
                Exit Sub
            End If

            ' Marking the clear as handled stops Delete from blanking colors or widths, which
            ' CollectOutput cannot parse once empty.
            e.Handled = True
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog( _
                            Me.FindForm(), _
                            ex)
        End Try
    End Sub

    Private Sub _grid_CurrentCellShowingDropDown(ByVal sender As Object, ByVal e As GridCurrentCellShowingDropDownEventArgs) Handles _grid.CurrentCellShowingDropDown
        Try
            If Me._ignoreGridEvents Then
                Exit Sub
            End If

            ' Focus stays on the grid while a drop-down opens.
            Me._grid.Focus()
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog( _
                            Me.FindForm(), _
                            ex)
        End Try
    End Sub

    Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click
        Try
            Me.CollectOutput()
            ' Setting OK closes the modal dialog; it is reached only after CollectOutput completes
            ' without an exception.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog( _
                            Me.FindForm(), _
                            ex)
        End Try
    End Sub

#End Region

End Class

''' <summary>
''' An immutable value; the constructor computes every field, including the key.
''' </summary>
Public Class AppearanceSettings
    Private ReadOnly _objectType As AppearanceObjectType
    Private ReadOnly _chartId As Integer
    Private ReadOnly _name As String
    Private ReadOnly _color As Color
    Private ReadOnly _width As AppearanceWidth

    ''' <summary>
    ''' Combines all five fields and drives Equals, GetHashCode and ToString.
    ''' </summary>
    Private ReadOnly _key As String

    Public ReadOnly Property ObjectType() As AppearanceObjectType
        Get
            Return Me._objectType
        End Get
    End Property

    Public ReadOnly Property ChartId() As Integer
        Get
            Return Me._chartId
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return Me._name
        End Get
    End Property

    Public ReadOnly Property Color() As Color
        Get
            Return Me._color
        End Get
    End Property

    Public ReadOnly Property Width() As AppearanceWidth
        Get
            Return Me._width
        End Get
    End Property

    Public Sub New(ByVal objectType As AppearanceObjectType, _
                   ByVal chartId As Integer, _
                   ByVal name As String, _
                   ByVal color As Color, _
                   ByVal width As AppearanceWidth)
        Me._objectType = objectType
        Me._chartId = chartId
        Me._name = name
        ' The color is normalized before the key is built, so two inputs mapping to the same
        ' matching color give equal settings.
        Me._color = ColorRenderer.GetMatchingColor(color)
        Me._width = width

        ' Invariant formatting keeps the key independent of culture. The color appears as its ARGB
        ' integer and the width as its enum name; for example, chart 3, name "A", ARGB -16777216
        ' and width Thin end the key with "3;A;-16777216;Thin".
        Me._key = String.Format(Globalization.NumberFormatInfo.InvariantInfo, _
                                "{0};{1};{2};{3};{4}", _
                                Me._objectType.ToString(), Me._chartId, Me._name, _
                                Me._color.ToArgb(), Me._width)
    End Sub

    ''' <summary>
    ''' Returns the enum's underlying integer value.
    ''' </summary>
    Public Shared Function GetWidth(ByVal width As AppearanceWidth) As Integer
        Return CType(width, Integer)
    End Function

    ''' <summary>
    ''' Maps an integer to a width bucket: 20 or more gives Thick, 8 to 19 gives Medium, and
    ''' anything below 8, including zero and negatives, gives Thin. For example, 10 gives Medium.
    ''' </summary>
    Public Shared Function GetWidth(ByVal width As Integer) As AppearanceWidth
        If width >= 20 Then
            Return AppearanceWidth.Thick
        ElseIf width >= 8 Then
            Return AppearanceWidth.Medium
        Else
            Return AppearanceWidth.Thin
        End If
    End Function

#Region "Base class overrides"

    ''' <summary>
    ''' Compares the keys ordinally, so all five fields, with the normalized color, must match.
    ''' </summary>
    Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim other As AppearanceSettings = TryCast(obj, AppearanceSettings)
        Return other IsNot Nothing AndAlso String.Equals(Me._key, other._key, StringComparison.Ordinal)
    End Function

    Public Overloads Overrides Function GetHashCode() As Integer
        Return Me._key.GetHashCode()
    End Function

    Public Overrides Function ToString() As String
        Return Me._key
    End Function

#End Region

End Class

''' <summary>
''' Keyed by ObjectType and ChartId; Name, Color and Width do not take part in matching.
''' </summary>
Public Class AppearanceSettingsList
    Implements IEnumerable(Of AppearanceSettings)

    Private ReadOnly _list As List(Of AppearanceSettings)

    Public Sub New()
        Me._list = New List(Of AppearanceSettings)()
    End Sub

    Public Sub Clear()
        Me._list.Clear()
    End Sub

    ''' <summary>
    ''' Scans the whole list and keeps the index of the last match. A match is replaced at the same
    ''' position, so order is kept; otherwise the new item is appended.
    ''' </summary>
    Public Sub AddOrReplace(ByVal objectType As AppearanceObjectType, ByVal chartId As Integer, ByVal name As String, ByVal color As Color, ByVal width As AppearanceWidth)
        Dim index As Integer = -1
        Dim candidateIndex As Integer = 0
        For Each candidate In Me._list
            If candidate.ObjectType = objectType AndAlso _
               candidate.ChartId = chartId Then
                index = candidateIndex
            End If
            candidateIndex = candidateIndex + 1
        Next

        Dim newItem = New AppearanceSettings(objectType, chartId, name, color, width)

        If index > -1 Then
            Me._list.RemoveAt(index)
            Me._list.Insert(index, newItem)
        Else
            Me._list.Add(newItem)
        End If
    End Sub

    Public Sub AddOrReplace(ByVal item As AppearanceSettings)
        ' Goes through the field overload, so a new item is built and its color normalized again.
        Me.AddOrReplace(item.ObjectType, item.ChartId, item.Name, item.Color, item.Width)
    End Sub

    ''' <summary>
    ''' Uses AppearanceSettings.Equals, so the item must match on all five fields, not only
    ''' ObjectType and ChartId.
    ''' </summary>
    Public Function Remove(ByVal item As AppearanceSettings) As Boolean
        Return Me._list.Remove(item)
    End Function

    ''' <summary>
    ''' Returns the first item with the given ObjectType and ChartId, or Nothing.
    ''' </summary>
    Public Function GetFirstOrNothing(ByVal objectType As AppearanceObjectType, ByVal chartId As Integer) As AppearanceSettings
        Return Me._list.FirstOrDefault(Function(x) x.ObjectType = objectType AndAlso _
                                                   x.ChartId = chartId)
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' The non-generic enumerator delegates to the generic one over the same inner list.
        Return Me.GetEnumerator1()
    End Function

    Public Function GetEnumerator1() As IEnumerator(Of AppearanceSettings) Implements IEnumerable(Of AppearanceSettings).GetEnumerator
        Return Me._list.GetEnumerator()
    End Function
End Class

Friend Class ColorComboBoxCellModel
    Inherits GridDropDownCellModel

    Public Sub New(ByVal grid As GridModel)
        MyBase.New(grid)
    End Sub

    ''' <summary>
    ''' Each grid control gets its own renderer, and with it its own color list.
    ''' </summary>
    Public Overloads Overrides Function CreateRenderer(ByVal control As GridControlBase) As GridCellRendererBase
        Return New ColorComboBoxCellRenderer(control, Me)
    End Function

End Class

Friend Class ColorComboBoxCellRenderer
    Inherits GridDropDownCellRenderer

    ''' <summary>
    ''' Owned by this renderer; it is created in InitializeDropDownContainer and disposed in
    ''' Dispose.
    ''' </summary>
    Private _colorList As ColorListControl

    Public Sub New(ByVal grid As GridControlBase, ByVal cellModel As GridCellModelBase)
        MyBase.New(grid, cellModel)

        ' No text box is shown; Draw paints the color instead.
        Me.DisableTextBox = True
        Me.DropDownButton = New GridCellComboBoxButton(Me)
        ' Builds the drop-down through the override below, which creates _colorList and hooks the
        ' popup events.
        Me.InitializeDropDownContainer()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The base renderer is disposed first, then the owned color list.
        MyBase.Dispose(disposing)
        If Me._colorList IsNot Nothing Then
            Me._colorList.Dispose()
            Me._colorList = Nothing
        End If
    End Sub

    Protected Overrides Sub InitializeDropDownContainer()
        MyBase.InitializeDropDownContainer()

        Me._colorList = New ColorListControl()
        Me._colorList.Dock = DockStyle.Fill
        AddHandler Me._colorList.SelectedIndexChanged, AddressOf _colorList_SelectedIndexChanged

        AddHandler Me.DropDownContainer.BeforePopup, AddressOf Me.BeforePopup
        AddHandler Me.DropDownContainer.Popup, AddressOf Me.Popup
        AddHandler Me.DropDownContainer.CloseUp, AddressOf Me.CloseUp

        Me.DropDownContainer.Controls.Add(Me._colorList)
        ' The width of 175 matches the color column width set in LoadDataIntoGrid.
        Me.DropDownContainer.Size = New Size(175, 200)
    End Sub

    ''' <summary>
    ''' Draws the base cell and then paints the Tag color over it, leaving the rightmost 20 pixels
    ''' free for the drop-down button.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As Graphics, ByVal cellRectangle As Rectangle, ByVal rowIndex As Integer, ByVal colIndex As Integer, ByVal style As GridStyleInfo)
        MyBase.Draw(g, cellRectangle, rowIndex, colIndex, style)

        Dim cellColor = CType(style.Tag, Color)
        ColorRenderer.Draw(g, cellColor, Brushes.Black, style.Font.GdipFont, _
                           New Rectangle(cellRectangle.X, cellRectangle.Y, cellRectangle.Width - 20, cellRectangle.Height))
    End Sub

    ''' <summary>
    ''' Before the list opens, it is preselected with the current cell's Tag color.
    ''' </summary>
    Private Sub BeforePopup(ByVal sender As Object, ByVal e As CancelEventArgs)
        If Me._colorList IsNot Nothing Then
            Me._colorList.SelectedColor = CType(Me.Grid.Model(Me.CurrentCell.RowIndex, Me.CurrentCell.ColIndex).Tag, Color)
        End If
    End Sub

    ''' <summary>
    ''' Focus returns to the grid after the popup appears.
    ''' </summary>
    Private Sub Popup(ByVal sender As Object, ByVal e As EventArgs)
        Me.DropDownContainer.FocusParent()
        Me.Grid.Focus()
    End Sub

    ''' <summary>
    ''' Runs on every close and writes the list's selected color into the cell Tag. IsModified is
    ''' cleared so the grid commits no cell value, and Refresh redraws the swatch.
    ''' </summary>
    Private Sub CloseUp(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.PopupClosedEventArgs)
        If Me._colorList IsNot Nothing Then
            Me.Grid.Model(Me.CurrentCell.RowIndex, Me.CurrentCell.ColIndex).Tag = Me._colorList.SelectedColor
            Me.CurrentCell.IsModified = False
            Me.CurrentCell.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Choosing a color closes the popup right away, which triggers CloseUp to store it.
    ''' </summary>
    Private Sub _colorList_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        If Me.DropDownContainer.IsShowing() Then
            Me.DropDownContainer.HidePopup()
        End If
    End Sub

End Class
