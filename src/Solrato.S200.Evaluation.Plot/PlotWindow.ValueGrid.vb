' Fills and refreshes the plot window's value grid and keeps the curve and cycle-type selections
' in step with the plot settings. UpdateGridsAndChart moves the selections between the select
' boxes and the settings, rebuilds the plot points and then redraws the chart, value grid and
' parameter grid. UpdateValueGrid gives the grid one row per plot point and sends each checked
' column name to a fill routine by its 1-based position. Each fill routine walks PlotPoints in the
' same order, so row j always shows the j-th point. After filling, rows are tagged, excluded
' cycles are styled, and the grid is sorted on SortedColumn and resized.
Imports System.Globalization
Imports Syncfusion.Windows.Forms.Grid
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.Evaluation.[Shared]
Imports Solrato.S200.SharedModules.ToolBarMenu
Imports System.Drawing.Printing
Imports System.Drawing
Imports System.Drawing.Drawing2D

Partial Friend Class PlotWindow
	Inherits MDIChildBaseForm

	''' <summary>
	''' Serves both as the Slope column name and as the response type that switches X and Y values
	''' to the G4 format.
	''' </summary>
	Private Const _SLOPE_TEXT As String = "Slope"
	Private Const _NUMERICAL_FORMAT_G4 As String = "G4"

	''' <summary>
	''' Restores the saved curve selection, or selects the previous item when none is saved or
	''' restoring throws, before the boxes are read back below.
	''' </summary>
	Friend Sub UpdateGridsAndChart()
		Dim selectedCurveNames As New ArrayList
		Dim selectedCycleTypes As New ArrayList
		Try
			If _plotInstance.PlotSettings.SelectedCurveNames.Count > 0 Then
				_curveNameSelectBox.SetSelection(_plotInstance.PlotSettings.SelectedCurveNames)
			Else
				_curveNameSelectBox.SetSelection([Shared].ItemPreviousNextSelectType.SelectPrevious)
			End If
		Catch ex As Exception
			_curveNameSelectBox.SetSelection([Shared].ItemPreviousNextSelectType.SelectPrevious)
		End Try

		If Not _plotInstance.PlotSettings.ResultMode Then
			selectedCurveNames = _curveNameSelectBox.GetSelection()
			selectedCycleTypes = _cycleTypeSelectBox.GetSelection()
			Dim tempSelectedCycleType As CycleAsp
			' Reset to zero before OR-ing so that flags from an earlier selection do not survive.
			_plotInstance.PlotSettings.SelectedCycleTypes = 0
			_plotInstance.PlotSettings.SelectedCurveNames.Clear()
			For Each cycleType As String In selectedCycleTypes
				' Each selected name becomes one CycleAsp flag and the flags are combined, so
				' selecting two types stores both bits; an unknown name makes Enum.Parse throw out
				' of this method.
				tempSelectedCycleType = CType([Enum].Parse(GetType(CycleAsp), cycleType.Trim), CycleAsp)
				_plotInstance.PlotSettings.SelectedCycleTypes = _plotInstance.PlotSettings.SelectedCycleTypes Or tempSelectedCycleType
			Next
			_plotInstance.PlotSettings.SelectedCurveNames = selectedCurveNames
		Else
			' ResultMode lasts for one call: the settings stay as they are this time, and the next
			' call reads the boxes again.
			_plotInstance.PlotSettings.ResultMode = False
		End If

		selectedCycleTypes = _plotInstance.GetCycleTypesAsArraylist()
		' Captions are set only when at least one curve and one cycle type remain selected.
		If _plotInstance.PlotSettings.SelectedCurveNames.Count > 0 And selectedCycleTypes.Count > 0 Then
			SetSpinSelectCaptions(_plotInstance.PlotSettings.SelectedCurveNames, selectedCycleTypes, _plotInstance.PlotSettings.XAxisVariableName, _plotInstance.PlotSettings.SelectedVariableValues)
		End If

		' Sorting is offered only for report point versus variable plots.
		_sortMenuItem.Enabled = (_plotInstance.PlotSettings.PlotType = Solrato.S200.Evaluation.Plot.PlotType.ReportPointVsVariable)

		' Must run before the three updates, because each of them reads the new PlotPoints.
		_plotInstance.CreatePlotPoints()

		UpdateChart()
		UpdateValueGrid()
		UpdateParameterGrid()
	End Sub

	''' <summary>
	''' Reinitializes the grid and turns a column name into its 1-based grid position for sorting;
	''' with checked columns {"X-Value","Y-Value","Cycle"}, "Cycle" gives 3. An unknown name keeps
	''' the old SortedColumn but caps it at the column count, so 5 becomes 3 here.
	''' </summary>
	Private Sub UpdateValueGridColumns(ByVal sortedColumn As String)
		InitializeValueGrid()
		If _plotInstance.PlotSettings.ValueGridColumnListChecked.Contains(sortedColumn) Then
			Dim index As Integer = 1
			For Each headerName As String In _plotInstance.PlotSettings.ValueGridColumnListChecked
				If headerName = sortedColumn Then
					Exit For
				Else
					index += 1
				End If
			Next
			_plotInstance.PlotSettings.SortedColumn = index
		Else
			If _plotInstance.PlotSettings.SortedColumn > _plotInstance.PlotSettings.ValueGridColumnListChecked.Count Then
				_plotInstance.PlotSettings.SortedColumn = _plotInstance.PlotSettings.ValueGridColumnListChecked.Count
			End If
		End If
	End Sub

	Private Sub UpdateValueGrid()
		' With no checked columns the grid is left untouched.
		If _plotInstance.PlotSettings.ValueGridColumnListChecked.Count = 0 Then
			Exit Sub
		End If

		With _valueGridControl
			.BeginUpdate()
			' Writing is enabled only for the fill, and the Finally block always sets the grid
			' back to read-only.
			.ReadOnly = False

			Try
				'insert rows
				.RowCount = 0
				.RowCount = _plotInstance.PlotPoints.Count

				' i follows the checked list order and grows for every column, including ones that
				' write nothing, so grid column i always belongs to the i-th checked name.
				Dim i As Integer = 1
				Dim column As String
				For Each column In _plotInstance.PlotSettings.ValueGridColumnListChecked
					' Annotation columns are matched by their prefix in any letter case.
					If column.ToUpper.StartsWith("ANNOT:") Then
						FillValueGridColumnAnnotation(i, column)
					Else
						Select Case column.ToUpper
							Case "X-Value".ToUpper
								FillValueGridColumnXValue(i)
							Case "Y-Value".ToUpper
								FillValueGridColumnYValue(i, column)
							Case "File Number".ToUpper
								FillValueGridColumnFileNumber(i)
							Case "Result File".ToUpper
								FillValueGridColumnResultFile(i)
							Case "Included".ToUpper
								FillValueGridColumnIncluded(i)
							Case "Cycle".ToUpper
								FillValueGridColumnCycleNumber(i)
							Case "Ranking".ToUpper
								FillValueGridColumnRanking(i)
							' VB cases do not fall through, so nothing happens here;
							' FillValueGridColumnRanking fills this column together with its own.
							Case "Ranking value".ToUpper
							Case "Cut-off".ToUpper
								FillValueGridColumnCutOff(i)
							Case "Residual Binding".ToUpper
								FillValueGridColumnResidualBinding(i)
							Case "R > Rmax".ToUpper
								FillValueGridColumnBindingBehavior(BindingBehaviorMarker.RLargerThanRMax, i)
							Case "Slow Diss".ToUpper
								FillValueGridColumnBindingBehavior(BindingBehaviorMarker.SlowDiss, i)
							Case _SLOPE_TEXT.ToUpper
								FillValueGridColumnBindingBehavior(BindingBehaviorMarker.Slope, i)
							Case "Sample Position".ToUpper
								FillValueGridColumnKeyword(i, KeywordColumnType.RackPosition, Nothing)
							' Any name not matched above is treated as a keyword name.
							Case Else
								FillValueGridColumnKeyword(i, KeywordColumnType.Keyword, column)
						End Select
					End If
					i += 1
				Next

				Dim j As Integer = 1
				' Second pass over the points: stores each point's Tag in the tag column and marks
				' rows whose cycle is excluded.
				For Each pPoint As PlotPoint In _plotInstance.PlotPoints
					.Item(j, _TAG_COLUMN).Tag = pPoint.Tag
					If _plotInstance.IsCycleIncluded(pPoint.FileNumber, pPoint.CycleNumber) = False Then
						.RowStyles(j).Font.FontStyle = FontStyle.Strikeout
						.RowStyles(j).TextColor = Color.Red
					End If
					j += 1
				Next

				' Sorts ascending on the position chosen by UpdateValueGridColumns.
				_valueGridWrapper.MultiColumnSort(True, _plotInstance.PlotSettings.SortedColumn, System.ComponentModel.ListSortDirection.Ascending)

				_valueGridWrapper.ResizeColumnsToFitContents(0, 0, .RowCount, .ColCount, True, False)

				' The panel is fitted only on the first fill; later widths are left as the user
				' sets them.
				If _firstValueGridUpdate Then
					FitValueGridPanelWidth()
				End If
				_firstValueGridUpdate = False

			Catch ex As Exception
				' Any fill error is shown to the user, and the Finally block still restores
				' read-only mode and ends the update.
				ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)

			Finally
				.ReadOnly = True

				.EndUpdate()
				.Refresh()

			End Try
		End With


	End Sub


	'''<summary>
	''' Fit the value grid panel to a width forthe  columns.
	''' Set maximum widith to 2/5 of PlotWindow 
	''' </summary>
	''' <remarks></remarks>
	Private Sub FitValueGridPanelWidth()
		' Example: columns totalling 450 plus 4 plus a 17-pixel scrollbar give 471; in a
		' 1000-pixel window this reaches 400, so the panel gets 400.
		Dim panelWidth As Integer = _valueGridControl.ColWidths.GetTotal(0, _valueGridControl.ColCount)
		' 2 border widths + 2 spaces between plot and table +width fo the scrollbar
		panelWidth = panelWidth + (2 * 2) + SystemInformation.VerticalScrollBarWidth
		If panelWidth >= ((2 * Me.Width) / 5) Then
			' User can changbe the Panels width manually, 
			' and the FitValueGridPanelWidth will only be run the first time this Window is shown
			panelWidth = CInt(2 * Me.Width / 5)
		End If
		_valueGridPanel.Width = panelWidth
	End Sub

	''' <summary>
	''' Takes the text after the last colon as the display name, so "Annot:Buffer" gives "Buffer".
	''' It finds the point's curve by CurveId equal to the Tag, then the annotation whose Value
	''' matches. If either is missing the cell stays empty, and the row still advances.
	''' </summary>
	Private Sub FillValueGridColumnAnnotation(ByVal columnIndex As Integer, ByVal columnName As String)
		Dim displayName As String = columnName.Split(":"c).Last
		With _valueGridControl

			Dim rowCount As Integer = 1
			For Each pPoint As PlotPoint In _plotInstance.PlotPoints
				Dim pointTag As String = pPoint.Tag
				' get the corresponding curve
				Dim curve As ResultPlotCurve = (From e In _plotInstance.PlotSettings.ResultPlotCurves
											   Where e.CurveId = pointTag).FirstOrDefault
				If curve IsNot Nothing Then
					' get the column annotation
					Dim columnAnnotation As Annotation = (From e In curve.AnnotationMappings.Keys
														  Where e.Value = displayName).FirstOrDefault
					If columnAnnotation IsNot Nothing Then
						' get and set the value
						.Item(rowCount, columnIndex).CellValue = curve.AnnotationMappings(columnAnnotation).Value
					End If
				End If
				rowCount += 1
			Next
		End With
	End Sub
	''' <summary>
	''' In report point versus variable plots other than "File &amp; Cycle", the X column shows the
	''' keyword value. Numerical keywords are parsed with the invariant culture so they hold numbers
	''' rather than text; other plot types show x as a Double.
	''' </summary>
	Private Sub FillValueGridColumnXValue(ByVal columnIndex As Integer)
		With _valueGridControl
			Dim j As Integer = 1
			For Each pPoint As PlotPoint In _plotInstance.PlotPoints
				If _plotInstance.PlotSettings.PlotType = PlotType.ReportPointVsVariable _
				AndAlso _plotInstance.PlotSettings.XAxisVariableName <> "File & Cycle" Then
					If pPoint.IsKeyWordNumerical Then
						.Item(j, columnIndex).CellValue = Double.Parse(pPoint.KeyWordValue, NumberFormatInfo.InvariantInfo)
					Else
						.Item(j, columnIndex).CellValue = pPoint.KeyWordValue
					End If
				Else
					.Item(j, columnIndex).CellValue = CDbl(pPoint.x)
				End If
				j += 1
			Next
		End With

		Select Case _plotInstance.PlotSettings.PlotType
			Case PlotType.ReportPointVsVariable
				' Keyword values get no numerical format; report point X values use G4 for Slope
				' and the window format otherwise, and other plot types are left unformatted.
				_valueGridWrapper.SetColumnNumericalFormat(columnIndex, "")
			Case PlotType.ReportPointVsReportPoint
				Select Case _plotInstance.PlotSettings.XAxisResponseType
					Case _SLOPE_TEXT
						_valueGridWrapper.SetColumnNumericalFormat(columnIndex, _NUMERICAL_FORMAT_G4)
					Case Else
						_valueGridWrapper.SetColumnNumericalFormat(columnIndex, _numericalFormat)
				End Select
			Case Else
				' Do nothing
		End Select
	End Sub

	''' <summary>
	''' Points discarded in adjustment show "NA" instead of a number, and Slope responses use G4.
	''' </summary>
	Private Sub FillValueGridColumnYValue(ByVal columnIndex As Integer, ByVal columnName As String)
		With _valueGridControl
			Dim rowCount As Integer = 1
			For Each pPoint As PlotPoint In _plotInstance.PlotPoints
				If pPoint.DiscardedInAdjustment Then
					.Item(rowCount, columnIndex).CellValue = "NA"
				Else
					.Item(rowCount, columnIndex).CellValue = CDbl(pPoint.y)
				End If

				rowCount += 1
			Next
		End With
		Select Case _plotInstance.PlotSettings.YAxisResponseType
			Case _SLOPE_TEXT
				_valueGridWrapper.SetColumnNumericalFormat(columnIndex, _NUMERICAL_FORMAT_G4)
			Case Else
				_valueGridWrapper.SetColumnNumericalFormat(columnIndex, _numericalFormat)
		End Select

	End Sub

	''' <summary>
	''' One RankingResults.Calculate call per point, using RankingCutOff, fills both this column and
	''' the "Ranking value" column; IndexOf plus one turns the 0-based list index into the grid
	''' column.
	''' </summary>
	Private Sub FillValueGridColumnRanking(ByVal columnPosition As Integer)
		' we now know that the valuegridcolumnlist contains "Ranking value"
		With _valueGridControl
			Dim valueColumnIndex As Integer = _plotInstance.PlotSettings.ValueGridColumnListChecked.IndexOf("Ranking value") + 1
			Dim i As Integer = 1
			For Each pPoint As PlotPoint In _plotInstance.PlotPoints
				Dim rankingResult As RankingAndValue = RankingResults.Calculate(pPoint, _plotInstance.PlotSettings.RankingCutOff)
				.Item(i, columnPosition).CellValue = rankingResult.Ranking
				.Item(i, valueColumnIndex).CellValue = rankingResult.Value
				i += 1
			Next
		End With
		_valueGridWrapper.SetColumnNumericalFormat(columnPosition, "")
	End Sub

	''' <summary>
	''' The cut-off comes from GetCutOff with an empty name, or with the point's curve name in
	''' fragment screens.
	''' </summary>
	Private Sub FillValueGridColumnCutOff(ByVal columnPosition As Integer)
		With _valueGridControl
			Dim rowCount As Integer = 1
			For Each pPoint As PlotPoint In _plotInstance.PlotPoints
				If pPoint.DiscardedInAdjustment Then
					.Item(rowCount, columnPosition).CellValue = "NA"
				Else
					Dim pointCutOff As CutOff
					If Not _plotInstance.PlotSettings.IsFragmentScreen Then
						pointCutOff = _plotInstance.GetCutOff(String.Empty)
					Else
						pointCutOff = _plotInstance.GetCutOff(pPoint.CurveName)
					End If
					' Equals is used because Double.NaN.Equals(Double.NaN) is true while NaN = NaN
					' is false.
					If pointCutOff.Level.Equals(Double.NaN) Then
						.Item(rowCount, columnPosition).CellValue = "NA"
					Else
						' The level itself counts as above: with a level of 10, y = 10 gives
						' "Above Cut-off".
						If pPoint.y >= pointCutOff.Level Then
							.Item(rowCount, columnPosition).CellValue = "Above Cut-off"
						Else
							.Item(rowCount, columnPosition).CellValue = "Below Cut-off"
						End If
					End If
				End If
				rowCount += 1
			Next
		End With
		_valueGridWrapper.SetColumnNumericalFormat(columnPosition, "")
	End Sub

	''' <summary>
	''' Shows "NA" for discarded points or when no residual binding result exists; otherwise shows
	''' the marker text looked up by the point's Tag.
	''' </summary>
	Private Sub FillValueGridColumnResidualBinding(ByVal columnPosition As Integer)
		With _valueGridControl
			Dim rowCount As Integer = 1
			For Each pPoint As PlotPoint In _plotInstance.PlotPoints
				If pPoint.DiscardedInAdjustment OrElse _plotInstance.ResidualBinding Is Nothing Then
					.Item(rowCount, columnPosition).CellValue = "NA"
				Else
					.Item(rowCount, columnPosition).CellValue = _plotInstance.ResidualBinding.GetMarkerText(pPoint.Tag)
				End If
				rowCount += 1
			Next
		End With
		_valueGridWrapper.SetColumnNumericalFormat(columnPosition, "")
	End Sub

	''' <summary>
	''' The marker chooses which behaviour is shown, one of R &gt; Rmax, Slow Diss and Slope, looked
	''' up by Tag; missing data or discarded points show "NA".
	''' </summary>
	Private Sub FillValueGridColumnBindingBehavior(ByVal marker As BindingBehaviorMarker, ByVal columnPosition As Integer)
		With _valueGridControl
			Dim rowCount As Integer = 1
			For Each pPoint As PlotPoint In _plotInstance.PlotPoints
				If pPoint.DiscardedInAdjustment OrElse _plotInstance.BindingBehavior Is Nothing Then
					.Item(rowCount, columnPosition).CellValue = "NA"
				Else
					.Item(rowCount, columnPosition).CellValue = _plotInstance.BindingBehavior.GetMarkerText(pPoint.Tag, marker)
				End If
				rowCount += 1
			Next
		End With
		_valueGridWrapper.SetColumnNumericalFormat(columnPosition, "")
	End Sub
	''' <summary>
	''' Uses the same inclusion test as the strikeout styling, so "No" rows are the red rows.
	''' </summary>
	Private Sub FillValueGridColumnIncluded(ByVal columnPosition As Integer)
		With _valueGridControl
			Dim j As Integer = 1
			For Each pPoint As PlotPoint In _plotInstance.PlotPoints
				If _plotInstance.IsCycleIncluded(pPoint.FileNumber, pPoint.CycleNumber) = False Then
					.Item(j, columnPosition).CellValue = "No"
				Else
					.Item(j, columnPosition).CellValue = "Yes"
				End If
				j += 1
			Next
		End With
		_valueGridWrapper.SetColumnNumericalFormat(columnPosition, "")
	End Sub
	''' <summary>
	''' Writes each point's file number into the column, one row per point, with no numerical
	''' format.
	''' </summary>
	Private Sub FillValueGridColumnFileNumber(ByVal columnPosition As Integer)
		With _valueGridControl
			Dim j As Integer = 1
			For Each pPoint As PlotPoint In _plotInstance.PlotPoints
				.Item(j, columnPosition).CellValue = pPoint.FileNumber
				j += 1
			Next
		End With
		_valueGridWrapper.SetColumnNumericalFormat(columnPosition, "")
	End Sub
	''' <summary>
	''' Caches one name per file number, so the data reader is asked once per file and the name is
	''' shown without its extension.
	''' </summary>
	Private Sub FillValueGridColumnResultFile(ByVal columnPosition As Integer)
		Dim resultFileNames As New Dictionary(Of Integer, String)
		With _valueGridControl
			Dim j As Integer = 1
			For Each pPoint As PlotPoint In _plotInstance.PlotPoints
				If Not resultFileNames.ContainsKey(pPoint.FileNumber) Then
					resultFileNames.Add(pPoint.FileNumber, RemoveFileExtension(_plotInstance.DataReader.ResultFileName(pPoint.FileNumber)))
				End If
				.Item(j, columnPosition).CellValue = resultFileNames(pPoint.FileNumber)
				j += 1
			Next
		End With
		_valueGridWrapper.SetColumnNumericalFormat(columnPosition, "")
	End Sub
	''' <summary>
	''' Writes each point's cycle number into the column, one row per point, with no numerical
	''' format.
	''' </summary>
	Private Sub FillValueGridColumnCycleNumber(ByVal columnPosition As Integer)
		With _valueGridControl
			Dim j As Integer = 1
			For Each pPoint As PlotPoint In _plotInstance.PlotPoints
				.Item(j, columnPosition).CellValue = pPoint.CycleNumber
				j += 1
			Next
		End With
		_valueGridWrapper.SetColumnNumericalFormat(columnPosition, "")
	End Sub

End Class
