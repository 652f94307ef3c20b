Imports Syncfusion.Windows.Forms

'*****************************************************************************************
'  Class:      CommonUserControlFunctions
'  Function:   This module contains common functions to the
'              controls in the S200 Affinity in solution plus-in.
'****************************************************************************************

Friend Module CommonUserControlFunctions

    ''' <summary>
    ''' Shared by all callers. Each FormatGrid call replaces it, so CurrentGridWrapper returns
    ''' the wrapper of the grid formatted last.
    ''' </summary>
    Private _gridWrapper As Solrato.X100.SharedModules.Grid.GridWrapper
    Private Const _DEFAULT_COLUMN_WIDTH As Integer = 50
    Private Const _DEFAULT_ROW_HEIGHT As Integer = 20
Private Const _ROW_HEIGHT As Integer = 40

    ''' <summary>
    ''' Sets axis labels and scaling for either chart. Always returns True, even when a setting
    ''' fails.
    ''' </summary>
    Friend Function InitCharts(ByVal initAffinityChart As Boolean, ByVal chart As AxBchartLib.AxBchart, _
           ByVal xAxisLabel As String, ByVal yAxisLabel As String) As Boolean
        '--------------------------------------------------------------------------------------------------
        ' Purpose :  Initiates the calibration chart and result chart, common for the two user controls
        '
        '
        ' Outputs : Boolean
        ' Throws : -
        '
        '
        '--------------------------------------------------------------------------------------------------
        Dim ex As Exception

        ' Any exception from the chart control is swallowed, and the caller carries on with
        ' whatever settings took effect before it.
        Try
            ' LabelText and LabelOrientation act on the label chosen by the preceding LabelId,
            ' so each id must be set before its text.
            With chart
                .LabelId = CType(3, Short)
                .LabelOrientation = CType(3, Short)
                .LabelText = yAxisLabel
                .LabelId = CType(6, Short)
                .LabelText = xAxisLabel
                .LabelId = CType(7, Short)
                .LegendVisible = False
                .AutoZoom = True
                .Visible = True

                If initAffinityChart Then
                    BChart5.cChartMaskErrMsgStatus(chart.lChart, 1, 0)
                    ' AxisMin and AxisLogScale act on the axis chosen by AxisId. A log axis
                    ' needs a positive minimum, which is why the minimum is 1.
                    .AxisId = CType(0, Short)
                    .AxisMin = CType(1, Single)
                    .AxisLogScale = True
                    .AxisId = CType(0, Short)
                End If
                .DlgScale = CType(3, Short)
                .AutoRedraw = True
            End With
        Catch ex
            'Doesn't do anything
        End Try

        ' Runs even when the chart settings above failed part way.
        [Shared].BChart5Util.BChartRescaleInitialize(chart)

        Return True
    End Function

    ''' <summary>
    ''' Grid column i takes entry i - 1 of each list, because column 0 is hidden. colAlignment
    ''' must hold at least as many entries as colNames.
    ''' </summary>
    Friend Sub FormatGrid(ByVal grid As Syncfusion.Windows.Forms.Grid.GridControl, ByVal colNames As ArrayList, ByVal colWidths As ArrayList, _
                      ByVal colAlignment As ArrayList, ByVal currentEvaluationMode As Integer)
        '-------------------------------------------------------------------------------------------
        ' Purpose :  Formats the look of the grid
        '
        ' Throws :  Solrato.X100.SharedModules.Grid.GridWrapperException or others
        ' Outputs  :
        ' Method   :
        ' Changes  : First revision
        '-------------------------------------------------------------------------------------------
        Dim colSize As Integer

        ' Needed for removing the selection marks
        Dim curveInfo As Syncfusion.Drawing.BrushInfo = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.ForwardDiagonal, Color.FromArgb(CType(203, Byte), CType(199, Byte), CType(184, Byte)), Color.FromArgb(CType(236, Byte), CType(234, Byte), CType(230, Byte)))
        ' The lines below may need to change
        Dim infoHeader As Syncfusion.Drawing.BrushInfo = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.BackwardDiagonal, Color.FromArgb(CType(203, Byte), CType(199, Byte), CType(184, Byte)), Color.FromArgb(CType(236, Byte), CType(234, Byte), CType(230, Byte)))
        Dim newContextMenu As New ContextMenu()
        _gridWrapper = New Solrato.X100.SharedModules.Grid.GridWrapper(grid, Nothing)

        With grid
            .ReadOnly = False
            .CommandStack.Enabled = False
            .Clear(True)
            .Model.TableStyle.Enabled = False			'Needed if the style for one cell = Static. (the locked cell)
            .DefaultGridBorderStyle = Syncfusion.Windows.Forms.Grid.GridBorderStyle.Solid
            .BaseStylesMap("Header").StyleInfo.Interior = infoHeader
            .BaseStylesMap("Row Header").StyleInfo.Interior = curveInfo
            .BaseStylesMap("Column Header").StyleInfo.Interior = infoHeader
            .Model.Properties.BackgroundColor = Color.White
            .BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            .NumberedRowHeaders = False
            .DefaultColWidth = _DEFAULT_COLUMN_WIDTH
            .DefaultRowHeight = _DEFAULT_ROW_HEIGHT
            .Cols.Hidden(0) = True

            ' Result allows left-button selection only and adds a copy menu. Other modes allow
            ' row, cell, multiple and keyboard selection with either mouse button.
            If currentEvaluationMode <> EvaluationMode.Result Then
                .ListBoxSelectionMode = System.Windows.Forms.SelectionMode.One
                .AllowSelection = Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Row
                ' This assignment replaces the row-only value set on the line before.
                .AllowSelection = Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Row Or Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Table Or Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Cell Or Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Multiple Or Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Shift Or Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Keyboard Or Syncfusion.Windows.Forms.Grid.GridSelectionFlags.AlphaBlend
                ' Left and Right are separate flag bits, so their sum equals their bitwise Or.
                .SelectCellsMouseButtonsMask = CType(CType(MouseButtons.Left + MouseButtons.Right, System.Int32), System.Windows.Forms.MouseButtons)
            Else
                .SelectCellsMouseButtonsMask = MouseButtons.Left
                _gridWrapper.AddCopyPasteMenu(newContextMenu, True, False, False, False, True)
            End If
            .VScroll = False
            .VerticalThumbTrack = True
            grid.ActivateCurrentCellBehavior = Syncfusion.Windows.Forms.Grid.GridCellActivateAction.None
            'Suppress resizing of columns and rows
            .ControllerOptions = grid.ControllerOptions And Not Syncfusion.Windows.Forms.Grid.GridControllerOptions.ResizeCells

            _gridWrapper.PreventHiddenColumsFromShowingOnDoubleClick = True

            ' When the name and width lists differ in length, colSize stays 0 and the grid
            ' gets no data columns.
            If colNames.Count = colWidths.Count Then
                colSize = colNames.Count
            End If
            .ReadOnly = False
            ' Must stay paired with the EndUpdate call below.
            .BeginUpdate() 'Block grid events
            .RowCount = 0
            .ColCount = colSize
            ' The header row is 40 pixels high, against the default 20 for data rows.
            .RowHeights(0) = _ROW_HEIGHT

            For i As Integer = 1 To colSize
                grid(0, i).Text = CStr(colNames(i - 1))
                .ColWidths(i) = CInt(colWidths(i - 1))
                .ColStyles (i).HorizontalAlignment = CType (colAlignment (i - 1), Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment)
            Next

            .Model.CutPaste.ClipboardFlags = .Model.CutPaste.ClipboardFlags Or Syncfusion.Windows.Forms.Grid.GridDragDropFlags.Text Or Syncfusion.Windows.Forms.Grid.GridDragDropFlags.Styles
            .EndUpdate()               'Allow grid events
            .Refresh()
            ' Cells are writable only while the headers are filled in. The grid ends
            ' read-only.
            .ReadOnly = True
            .WantTabKey = False
            Return
        End With
    End Sub

    ''' <summary>
    ''' Bold is only ever added. With bold False the current font of the range is left as it is.
    ''' </summary>
    Friend Sub SetTextProperties (ByVal startPos as Integer, ByVal endPos as Integer, ByVal rtfBox as RichTextBox, ByVal bold as Boolean, ByVal color as Color)
        '-------------------------------------------------------------------------------------------
        ' Purpose :  Used for formating parts of the rtf notes
        '
        ' Throws :  Others
        ' Outputs  :
        ' Method   :
        ' Changes  : First revision
        '-------------------------------------------------------------------------------------------
        rtfBox.Select (startPos, endPos)
        If bold Then
            rtfBox.SelectionFont = New Font (rtfBox.Font, FontStyle.Bold)
        End If
        rtfBox.SelectionColor = color
    End Sub

    ''' <summary>
    ''' Formats only the newly appended text. The regular branch keeps bold from an earlier call
    ''' from carrying over into this text.
    ''' </summary>
    Friend Sub AppendText(ByVal rtfControl As RichTextBox, ByVal text As String, ByVal bold As Boolean, ByVal color As Color)
        '-------------------------------------------------------------------------------------------
        ' Purpose :  Used for formating parts of the rtf notes
        '
        ' Throws :  Others
        ' Outputs  :
        ' Method   :
        ' Changes  : First revision
        '-------------------------------------------------------------------------------------------
        Dim startPos As Integer = rtfControl.TextLength

        rtfControl.AppendText(text)
        Dim endPos As Integer = rtfControl.TextLength
        rtfControl.Select(startPos, endPos)

        If bold Then
            rtfControl.SelectionFont = New Font(rtfControl.Font, FontStyle.Bold)
        Else
            rtfControl.SelectionFont = New Font(rtfControl.Font, FontStyle.Regular)
        End If

        rtfControl.SelectionColor = color
    End Sub

    Friend Sub SetBoldText (ByVal startPos as Integer, ByVal endPos as Integer, ByVal rtfBox as RichTextBox)
        '-------------------------------------------------------------------------------------------
        ' Purpose :  Used for formating parts of the rtf notes
        '
        ' Throws :  Others
        ' Outputs  :
        ' Method   :
        ' Changes  : First revision
        '-------------------------------------------------------------------------------------------

        rtfBox.Select (startPos, endPos)
        rtfBox.SelectionFont = New Font (rtfBox.Font, FontStyle.Bold)
    End Sub

    ''' <summary>
    ''' The new font uses the box's family at the given size in regular style, so bold set
    ''' earlier on the range is lost.
    ''' </summary>
    Friend Sub SetSizeText (ByVal startPos as Integer, ByVal endPos as Integer, ByVal rtfBox as RichTextBox, ByVal size as Integer)
        '-------------------------------------------------------------------------------------------
        ' Purpose :  Used for formating parts of the rtf notes
        '
        ' Throws :  Others
        ' Outputs  :
        ' Method   :
        ' Changes  : First revision
        '-------------------------------------------------------------------------------------------

        rtfBox.Select (startPos, endPos)
        rtfBox.SelectionFont = New Font (rtfBox.Font.FontFamily, size)
    End Sub

    Public ReadOnly Property CurrentGridWrapper () As Solrato.X100.SharedModules.Grid.GridWrapper
    '-------------------------------------------------------------------------------------------
    ' Purpose :  ReadOnly property Current grid wrapper element
    ' Throws :  -
    ' Outputs  : Gridwrapper
    ' Method   : Returns Current gridwrapper
    ' Changes  : First revision
    '-------------------------------------------------------------------------------------------
        Get
            Return _gridWrapper
        End Get
    End Property

End Module
