Imports System.Windows.Forms
Imports Solrato.ExceptionManagement
Imports Solrato.Math
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.Evaluation.Shared
Imports Syncfusion.Windows.Forms.grid
Imports Solrato.XmlManagement


#Region "CustomizeDataForExportProvider"
''' <summary>
''' The purpose of this provider class is to standardize the handling of the export data customizations in the methods and results.
''' the implementation should be a communication provider for this functionality.
''' The company that does the implementation has to provide an overwriting class which provides the
''' way to create the export data parameters defintions list and it provides the way to evaluate
''' the export data parameter if no data visible status is found in the method.
''' </summary>
''' <remarks>
''' </remarks>
''' <history>
''' </history>
Public Class CustomizeDataForExportProvider
    Implements ICustomizeDataForExportProvider
    '''following constant defines strings for the f-value (needs special handling)
    ''' the f value in the Flow method resulted in an incosisten naming
    ''' 	-The f is printed as "f", after the display flow parameter has changed to "Flow", the f record remained mapped to f
    ''' 	as there was no real match in the model of f to Flow, therefore the latter name was not recognized as parameter name and registered as userdefined
    ''' 	and printed in the result with the name given by the user
    ''' 	-Since the bug has appeared in different versions but the results with the Flow name could be saved and not be manipulated any more
    ''' 	it was decided, that in the Report we should display this value always as Flow, even if got to the paramrecord as "f"
    ''' 	and if the user defined the export data f the value should be aligned in the list to the display "Flow" record not to the "f"
    ''' 	!!! the save of the results will always "enforce Flow a name, if the user creates an export data record displays as "Flow (ul/min)", the result also will display Flow due to un-recognized custom export data record
    Private Const _DISPLAYFLOWPARAMETER_NAME As String = "f"
    ''' <summary>
    ''' "Flow" and "f", both with unit ul/min, are treated as the same parameter by
    ''' RefineReportData.
    ''' </summary>
    Private Const _TEMPLATEFLOWPARMETER_NAME As String = "Flow"
    Private Const _FLOWPARAMETERUNIT As String = "ul/min"
    Private Const _STDERROR As String = "SE"
    Private Const _TVALUE As String = "T"
    Private Const _FLOWPARAMWITHUNIT As String = "Flow (ul/min)"
    'variable for local storage of flagged customized columns (user has selected export data , deselected or rearraned the columns)
    Private _preferredCustomColumns As ExportDataColumnDefinitionList
    Private _isDataForExportGridAvailable As Boolean = False

    '''access variable for initially store all the data directly from the grids to be exported
    ''' the data will be manupulated due to customizations then - grid will be populated with 
    ''' the visible and not duplicate columns only
    Private ReadOnly _reportData As New Dictionary(Of ReportDataComlumn, IList(Of ReportDataRow))


#Region "ICustomizeDataForExportProvider Implementation"
    ''' <summary>
    ''' True once loaded definitions have entries or an export grid was filled, and reset by
    ''' Init when the fit statistics changed.
    ''' </summary>
    Public ReadOnly Property IsDataForExportGridAvailable() As Boolean Implements ICustomizeDataForExportProvider.IsDataForExportGridAvailable
        Get
            Return _isDataForExportGridAvailable
        End Get
    End Property

    'public access to a method which is passed as a call back to create once the data for export grid
    'in the ParameterUiProvider the method is used to populate the report control with a possible 2nd (3rd, 4th, nth grid)
    Public Sub Init(ByVal parametersGrid As Syncfusion.Windows.Forms.Grid.GridControl, ByVal reportGrid As Syncfusion.Windows.Forms.Grid.GridControl) Implements ICustomizeDataForExportProvider.Init
        Try
            ' Cleared first, so every early exit below leaves no data behind.
            _reportData.Clear()
            ' Without column definitions no column could be associated, and
            ' GetExportDataColumn reads _preferredCustomColumns, so nothing is collected.
            If _preferredCustomColumns Is Nothing Then
                Exit Sub
            End If
            ' if the _preferredCustomColumns.FitStatistics is not the same with the EvaluationManager.FitStatistics -> clear this variable
            ' and regenerate the data for export
            If _preferredCustomColumns.FitStatistics <> Solrato.S200.Evaluation.EvaluationManagement.EvaluationManager.FitStatistics Then
                _preferredCustomColumns.Clear()
                _isDataForExportGridAvailable = False
                Exit Sub
            End If

            Dim exportedReport As Syncfusion.Windows.Forms.grid.GridControl = reportGrid
            ' An empty report grid ends Init before the parameters grid is read, so
            ' _reportData stays empty.
            If exportedReport.RowCount = 0 Then
                Exit Sub
            End If

            '!!!IMPORTANT
            '!!!the model is filled in with the default values of the export data columns (based on all fit statistics of the fits in the method and/or method finalization)
            '!!!any user selection concerning the export data is ignored for the time beeing

            Dim reportDataColumnIndex As Integer = 1    'the current column index in the report data flags (needed in ApplyColDef)
            'obtain the column names and units of the report (no further need for the model functionality)
            For colI As Integer = 1 To exportedReport.ColCount
                ' Row 0 holds the header. Columns with an empty header are not collected.
                If Not String.IsNullOrEmpty(exportedReport(0, colI).Text) Then

                    'determine the parameter name (splitt at blank, take the first part - name), unit (split from blank, pick the unit - strip brackets)
                    '###DONT NEED EXPORT DATA COLUMN DEFINITION HERE, IT IS ANYWAY NOT HANDLED UP TO NOW###
                    Dim dataItem As New ReportDataComlumn()

                    '-Name within brackets
                    '!!bracket included in textstring
                    dataItem.NameAndUnit = exportedReport(0, colI).Text

                    ' Every column starts visible until ApplyColumnDefinitions applies the
                    ' user's choice.
                    dataItem.Visiblity = True

                    'the index in the models must be set as index in the report (col index) as the order is the same as in the report
                    dataItem.Index = colI

                    'index for next column - currently for dat, SE and T :(
                    reportDataColumnIndex = colI + 1

                    ' The link to a definition is made against the list held at this
                    ' moment and is what ApplyColumnDefinitions later matches on.
                    dataItem.AssoicatedExportDataColumn = GetExportDataColumn(exportedReport(0, colI).Text)

                    'add the rows
                    Dim rowList As New List(Of ReportDataRow)
                    'the grid starts with row index 1; 0 is the header
                    For rowI As Integer = 1 To exportedReport.RowCount
                        Dim reportRowItem As New ReportDataRow

                        ' A Double in Tag marks a numeric cell. StrValue is taken from
                        ' CellValue so the text written to the export grid is the one the
                        ' grid holds, and DoubleVal keeps the number for the Tag.
                        If TypeOf exportedReport(rowI, colI).Tag Is Double Then
                            reportRowItem.DoubleVal = CDbl(exportedReport(rowI, colI).Tag)
                            reportRowItem.StrValue = CStr(exportedReport(rowI, colI).CellValue)
                        Else
                            reportRowItem.StrValue = exportedReport(rowI, colI).Text
                        End If
                        'add item to the list
                        rowList.Add(reportRowItem)
                    Next rowI

                    'create a new ReportDataComlumn for the data item for one column
                    _reportData.Add(dataItem, rowList)
                End If
            Next colI
            exportedReport = Nothing

            Dim exportedParams As Syncfusion.Windows.Forms.grid.GridControl = parametersGrid
            ' Exiting here keeps the report columns but skips RefineReportData, so their
            ' Name and Unit stay unset and no flow column is flagged as a duplicate.
            If exportedParams.RowCount = 0 Then
                Exit Sub
            End If

            'go through the parameters grid and in case, if they are not included in the reportGrids add them to the list
            'the found params are all userdefined, any other params than the ones listed in the report are always userdefined.
            For colI As Integer = 1 To exportedParams.ColCount
                'get the current parameterName
                Dim cParamName As String = exportedParams(0, colI).Text
                ' A parameters-grid column counts as already present only when its header
                ' equals a report column's NameAndUnit exactly, case and spacing included.
                ' Any other header is added as a further column.
                If (Not String.IsNullOrEmpty(cParamName)) AndAlso (_reportData.Where(Function(key) key.Key.NameAndUnit = cParamName).Count = 0) Then
                    Dim userdefinedParamColumn As New ReportDataComlumn()
                    'the userdefined params are not included in the reportGrids, add:
                    ' -name
                    userdefinedParamColumn.NameAndUnit = cParamName
                    'visibility
                    userdefinedParamColumn.Visiblity = True
                    'index
                    userdefinedParamColumn.Index = reportDataColumnIndex
                    'export data column
                    userdefinedParamColumn.AssoicatedExportDataColumn = GetExportDataColumn(cParamName)
                    ' User-defined columns are numbered on from the last report
                    ' column that has a header, so they follow the report columns.
                    reportDataColumnIndex = reportDataColumnIndex + 1

                    'add the rows
                    Dim rowList As New List(Of ReportDataRow)
                    'the grid starts with row index 1; 0 is the header
                    For rowI As Integer = 1 To exportedParams.RowCount
                        Dim reportRowItem As New ReportDataRow
                        Dim cellText As String = String.Empty


                        ' StrValue is set in both branches because UpdateDataForExportGrid
                        ' writes a cell only when StrValue is not empty.
                        If TypeOf exportedParams(rowI, colI).Tag Is Double Then
                            '119292due to a problem with the conversion from double to string and back the cellText was not converted 
                            'correctly, therfore another control suddenly appeared as duplicate , this was due to the different formats - 
                            'for some the comma disappeared. As result the DoubleVal was set instead of the StrValue - therefore changed the order
                            'that the StrValue gets always set
                            reportRowItem.DoubleVal = CDbl(exportedParams(rowI, colI).Tag)
                            reportRowItem.StrValue = CStr(exportedParams(rowI, colI).CellValue)
                        Else
                            reportRowItem.StrValue = exportedParams(rowI, colI).Text
                        End If
                        'add item to the list
                        rowList.Add(reportRowItem)
                    Next rowI

                    'create a new ReportDataComlumn for the data item for one column
                    _reportData.Add(userdefinedParamColumn, rowList)
                End If
            Next colI
            exportedParams = Nothing

            'correct the report data item for report data structure
            RefineReportData()

        Catch ex As Exception
            ' Errors are shown and not rethrown, so _reportData may hold only the columns
            ' collected before the failure.
            ExceptionManager.Instance.ShowDialog(Nothing, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Copies all the data from the _reportData object based on the visibility status into the 
    ''' passed in grid - it is appended by 0 props and CoveredRanges whatever.
    ''' It returns the information about the existence of any visible row(so at least one column is visible)
    ''' </summary>
    ''' <param name="exportDataGrid"></param>
    ''' <param name="curveSet"></param>
    ''' <param name="mode"></param>
    ''' <returns>
    ''' ''False if there is no visible row, or it has failed otherwise True
    ''' </returns>
    ''' <remarks></remarks>
    Public Function UpdateDataForExportGrid(ByVal exportDataGrid As GridControl, ByVal curveSet As CurveSetItem, ByVal mode As EnumsAndHelp.KineticsAffinityMode) As Boolean Implements ICustomizeDataForExportProvider.UpdateDataForExportGrid
        ' With nothing collected the grid is left untouched and keeps its previous
        ' contents.
        If _reportData.Count = 0 Then
            Return False
        End If
        Try
            '''Kinetics' Report has 2 lines of header: the first with the injection curve name (attached to each "regular" cell:
            '''in case, that the there is more than 1 channel, this is stored in the curveSetItem
            '''Affinity's Report has only one header (the columns name)
            Dim colIndex As Integer = 1
            Dim isVisibleRowAvailabe As Boolean = False
            Dim exportDataGridControlBase As GridControl = exportDataGrid

            '''clean the grid before all others 
            exportDataGridControlBase.ClearCells(Syncfusion.Windows.Forms.Grid.GridRangeInfo.Cells(0, 0, exportDataGridControlBase.RowCount, exportDataGridControlBase.ColCount), True)
            exportDataGridControlBase.Selections.Clear()
            ' Cells that receive text are turned white further down, so any cell that
            ' stays empty keeps this gray.
            exportDataGridControlBase.BackColor = Color.LightGray ' will define protected cells in acitvated cell CompareFits format to LiightGray
            ' Sized to the longest column, which is safe here because _reportData is known
            ' not to be empty.
            exportDataGridControlBase.RowCount = GetMaxRowCount()

            '''kinetics' dataExportGrid contains a extra row (fist row) with the name of the injection curve, therefore the cell of curves are maintained, and 
            ''' the column title is in the second (very first row = 0)
            If mode = EnumsAndHelp.KineticsAffinityMode.Kinetics Then
                exportDataGridControlBase(0, 0).Text = "Curve"

                exportDataGridControlBase(1, 0).Text = " "
                ' Curve names get the subset caption only when there is more than one
                ' subset.
                Dim needCurveCaption As Boolean = (curveSet.NoSubsets > 1)
                colIndex += 1
                For ci As Integer = 0 To curveSet.NoSubsets - 1
                    Dim iSample As SampleSubSetItem = curveSet.GetSubset(ci)
                    'add column curve names - and one or more injection (depending on no injection and cycles)
                    Dim sortedNames As String() = iSample.SortedIncludedCycleNames()
                    For si As Integer = 0 To sortedNames.Length - 1
                        Dim cycleName As String = sortedNames(si)
                        Dim curCurve As KinCurveItem = iSample.GetCurve(cycleName)
                        exportDataGridControlBase(colIndex, 0).Text = curCurve.Name(needCurveCaption, ci + 1, iSample.CurveName)
                        exportDataGridControlBase(colIndex, 0).WrapText = False


                        'union available cells, if any (iNo > 1)                                                    
                        If curCurve.NoInjections > 1 Then
                            ' Each curve caption covers one cell per injection. For
                            ' example, a curve with NoInjections = 3 at colIndex 2 covers
                            ' index 2 to 4.
                            exportDataGridControlBase.CoveredRanges.Add(Syncfusion.Windows.Forms.Grid.GridRangeInfo.Cells(colIndex, 0, colIndex + curCurve.NoInjections - 1, 0))
                        End If

                        ' The next curve starts after all of this curve's injections, at 5
                        ' in the example above.
                        colIndex += curCurve.NoInjections
                    Next si
                Next ci
            End If

            'this will give all the visible values of the dictionary (value=isVisible)
            Dim visibleColumns = GetVisibleColumns()

            'The grid column-count has to be set to the needed columns count: has to be done before the actual following!!!
            exportDataGridControlBase.ColCount = visibleColumns.Count

            '+1 becauce grid first column contained the row caption
            Dim colNr As Integer = 1
            ' Columns come ordered by Index. Export column 0 holds row captions, so data
            ' starts at column 1.
            For Each columnEntry In visibleColumns
                Dim dataColumn As ReportDataComlumn = columnEntry.Key
                exportDataGridControlBase(0, colNr).Text = dataColumn.NameAndUnit
                Dim dataRowsList As IList(Of ReportDataRow) = _reportData.Item(dataColumn)

                exportDataGridControlBase.RowCount = System.Math.Max(exportDataGridControlBase.RowCount, dataRowsList.Count)
                Dim rowNr As Integer = 1
                For Each rowEntry In dataRowsList
                    ' A row with an empty StrValue leaves its cell blank and untagged, so
                    ' the cell keeps the gray background set above.
                    If Not String.IsNullOrEmpty(rowEntry.StrValue) Then
                        exportDataGridControlBase(rowNr, colNr).CellValue = rowEntry.StrValue
                        exportDataGridControlBase(rowNr, colNr).Tag = rowEntry.DoubleVal
                    End If
                    rowNr += 1
                Next
                colNr += 1
            Next


            ' The availability flag is only ever set True here. An empty result leaves it
            ' at its previous value while the function still returns False.
            If exportDataGridControlBase.ColCount > 0 And exportDataGridControlBase.RowCount > 0 Then
                _isDataForExportGridAvailable = True
                'this means - the reports are available
                isVisibleRowAvailabe = True
            End If

            ' when the grid was updated the cell values will be displayed in white
            For rowI As Integer = 1 To exportDataGridControlBase.RowCount
                For colI As Integer = 1 To exportDataGridControlBase.ColCount
                    If exportDataGridControlBase(rowI, colI).Text.Length > 0 Then
                        exportDataGridControlBase(rowI, colI).BackColor = Color.White
                    End If
                Next colI
            Next rowI

            'shows the columns after they were added to the _reportData object
            exportDataGridControlBase.ColWidths.ResizeToFit(Syncfusion.Windows.Forms.Grid.GridRangeInfo.Cells(0, 0, exportDataGridControlBase.RowCount, exportDataGridControlBase.ColCount), Syncfusion.Windows.Forms.Grid.GridResizeToFitOptions.IncludeHeaders)
            exportDataGridControlBase = Nothing
            Return isVisibleRowAvailabe
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Nothing, ex)
            Return False
        End Try
    End Function
    ''' <summary>Gathers all info from _reportData to be viewed in the Txt Preview Box of the Report Layout
    ''' </summary>
    ''' <param name="txtGen"></param>
    ''' <remarks></remarks>
    Public Sub ToPreview(ByRef txtGen As EvalItemPreviewGenerator) Implements ICustomizeDataForExportProvider.ToPreview
        ' The preview lists the column definitions, not the collected values, and adds
        ' nothing when none are loaded.
        If _preferredCustomColumns IsNot Nothing Then
            _preferredCustomColumns.ToPreview(txtGen)
        End If
    End Sub
    ''' <summary>
    ''' Returns the max row count of the _reportData object
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>If nothing it returns 0 </remarks>
    Private Function GetMaxRowCount() As Integer
        Try
            ' Max throws on an empty sequence. The dialog is then shown and the function
            ' returns 0. UpdateDataForExportGrid only calls this after checking that
            ' _reportData is not empty.
            Return _reportData.Values.Select(Function(item) item.Count).Max()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Nothing, ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns the list of column data, which is filled in with the last definitions (defined by the user or not)
    ''' The returned list is directly assigned to the grid which takes the visibility and the column in currect increasing order as argument
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetColumnsDefinition( _
    ByVal mode As EnumsAndHelp.KineticsAffinityMode, _
    ByVal modelFits As ModelBase _
    ) As ExportDataColumnDefinitionList Implements ICustomizeDataForExportProvider.GetColumnsDefinition
        ' Definitions are created on first request and rebuilt only when the fit
        ' statistics differ from the current ones.
        If _preferredCustomColumns Is Nothing Then
            _preferredCustomColumns = ExportDataColumnDefinitionList.CreateUpdatedColumns(mode, modelFits)
        Else
            ' if the _preferredCustomColumns.FitStatistics is not the same with the EvaluationManager.FitStatistics -> clear this variable
            ' and regenerate the data for export
            If _preferredCustomColumns.FitStatistics <> Solrato.S200.Evaluation.EvaluationManagement.EvaluationManager.FitStatistics Then
                ' The old list object is emptied before it is replaced, so any holder of
                ' the earlier reference sees an empty list and loses the user's
                ' selections.
                _preferredCustomColumns.Clear()
                _preferredCustomColumns = ExportDataColumnDefinitionList.CreateUpdatedColumns(mode, modelFits)
            End If
        End If

        Return _preferredCustomColumns
    End Function

    ''' <summary>
    ''' REalizes the change of the column order, names changes and will be obtained from the _revisedcolumn ExportDataColumnDefinitionList
    ''' in the export data report layout 
    ''' </summary>
    ''' <remarks>Not needed info covering units for checking in display or statistics</remarks>
    Public Sub ApplyColumnDefinitions() Implements ICustomizeDataForExportProvider.ApplyColumnDefinitions
        ' Both the collected columns and the user's definitions are needed to match
        ' anything.
        If _reportData.Count = 0 OrElse _preferredCustomColumns Is Nothing Then
            Exit Sub
        End If

        Dim resultIndex As Integer = 0
        For Each exportData In _preferredCustomColumns

            ' The match is by reference, so only definition objects from the current
            ' _preferredCustomColumns instance are found. If GetColumnsDefinition has
            ' rebuilt the list since Init, no column matches until Init runs again.
            Dim matchingOnes As IEnumerable(Of ReportDataComlumn) = _reportData.Keys.Where(Function(key) key.AssoicatedExportDataColumn Is exportData)
            If matchingOnes.Count > 0 Then
                ' Only the first matching column takes the user's visibility and position.
                ' Further columns linked to the same definition keep their Init values.
                matchingOnes.FirstOrDefault().Visiblity = exportData.Visible
                ' Matched columns get a 0-based position in definition order. Unmatched
                ' ones keep their Init index, so they can sort between or after the
                ' matched ones.
                matchingOnes.FirstOrDefault().Index = resultIndex
                resultIndex = resultIndex + 1
            End If
        Next
    End Sub

#End Region


    ''' <summary>
    ''' Returns the list of visible columns from the reportdata and they are order increasing by their column index
    ''' from the reportdata
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetVisibleColumns() As IEnumerable(Of KeyValuePair(Of ReportDataComlumn, IList(Of ReportDataRow)))
        'there can be more columns with same name - so make the distinction based on index
        Return _reportData.Select(Function(item) item).Where(Function(item) item.Key.Visiblity = True And item.Key.IsDuplicate = False).OrderBy(Function(item) item.Key.Index)
    End Function

    Private Sub RefineReportData()
        'split the name and the unit (within brackets) of each column
        For Each dataColumn As ReportDataComlumn In _reportData.Keys
            ' For example, "Ka (1/Ms)" splits into "Ka " and "1/Ms", giving Name "Ka" and
            ' Unit "1/Ms". A header with no brackets, such as "Rmax", gives one part, so
            ' Name is the whole text and Unit is empty.
            Dim nameUnitSplitted As String() = dataColumn.NameAndUnit.Split(New Char() {"("c, ")"c}, StringSplitOptions.RemoveEmptyEntries)
            If nameUnitSplitted.Length > 1 Then
                dataColumn.Name = nameUnitSplitted.ElementAt(0).Trim()
                dataColumn.Unit = nameUnitSplitted.ElementAt(1).Trim()
            Else
                dataColumn.Name = dataColumn.NameAndUnit
                dataColumn.Unit = String.Empty
            End If
        Next

        'check if there are any columns with the same Name values instead of CG and/or Flow, the FlowParameter value needs special handling 
        'in case of the Flow value 2 rows will be present in the reportData:
        ' 1. f (ul/min)
        ' 2. Flow (ul/min)
        ' the entries which are not named f will be renamed to f
        ' and will have in addition a flag that they are duplicates
        Dim exportFlowCandidates = _reportData.Select(Function(dataItem) dataItem).Where(Function(dataItem) (dataItem.Key.Name = _DISPLAYFLOWPARAMETER_NAME And dataItem.Key.Unit = _FLOWPARAMETERUNIT) _
                                                                                                                                                                 Or (dataItem.Key.Name = _TEMPLATEFLOWPARMETER_NAME And dataItem.Key.Unit = _FLOWPARAMETERUNIT) _
                                                                                                                                                                 Or (dataItem.Key.NameAndUnit = _FLOWPARAMWITHUNIT))

        'set the name of the flow parameter to f and flag it as duplicate
        Dim keepFirstFlow As Boolean = Not exportFlowCandidates.Any(Function(c) c.Key.Name = _DISPLAYFLOWPARAMETER_NAME)
        For Each item As KeyValuePair(Of ReportDataComlumn, IList(Of ReportDataRow)) In exportFlowCandidates
            ' A column already named f is left alone and stays visible. Every other flow
            ' form is renamed to f and flagged, except the first one when no column is
            ' named f, so GetVisibleColumns drops the rest and only one
            ' flow column reaches the export grid.
            If item.Key.Name <> _DISPLAYFLOWPARAMETER_NAME Then
                item.Key.Name = _DISPLAYFLOWPARAMETER_NAME
                item.Key.IsDuplicate = Not keepFirstFlow
                keepFirstFlow = False
            End If
        Next
    End Sub


    Protected Friend Overridable Sub Save(ByVal modelSection As XmlSection)
        Try
            ' Nothing is written when no definitions exist, and a failure is shown, not
            ' rethrown.
            If _preferredCustomColumns IsNot Nothing Then
                _preferredCustomColumns.Save(modelSection)
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Nothing, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The interface call is routed to the overridable method, so a subclass override also
    ''' applies when called through the interface.
    ''' </summary>
    Private Sub ICustomizeDataForExportProvider_Save(ByVal modelSection As Solrato.XmlManagement.XmlSection) Implements ICustomizeDataForExportProvider.Save
        Save(modelSection)
    End Sub



    Public Sub SaveToMethod(ByVal section As Solrato.XmlManagement.XmlSection) Implements ICustomizeDataForExportProvider.SaveToMethod
        Try
            ' As in Save, no definitions means nothing is written to the method section.
            If _preferredCustomColumns IsNot Nothing Then
                _preferredCustomColumns.SavetoMethod(section)
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Nothing, ex)
        End Try
    End Sub


    Protected Friend Overridable Sub Open(ByVal modelSection As XmlSection, ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal fit As ModelBase)
        Try
            ' A missing or childless section leaves the current definitions in place.
            If modelSection IsNot Nothing AndAlso modelSection.HasChildNodes Then
                'the creation of the export data columns defintions list
                _preferredCustomColumns = New ExportDataColumnDefinitionList(modelSection, mode, fit)
                ' Availability is set only when the loaded list has entries. It is never
                ' reset to False here.
                If _preferredCustomColumns.Count > 0 Then
                    _isDataForExportGridAvailable = True
                End If
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Nothing, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Routed to the overridable Open so overrides apply through the interface.
    ''' </summary>
    Private Sub ICustomizeDataForExportProvider_Open(ByVal modelSection As Solrato.XmlManagement.XmlSection, ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal fit As ModelBase) Implements ICustomizeDataForExportProvider.Open
        Open(modelSection, mode, fit)
    End Sub

    Protected Friend Overridable Sub OpenFromMethod(ByVal modelSection As XmlSection, ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal fit As ModelBase)
        Try
            'the creation of the export data columns defintions list directly from the method
            _preferredCustomColumns = ExportDataColumnDefinitionList.OpenFromMethod(modelSection, mode, fit)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Nothing, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Routed to the overridable OpenFromMethod so overrides apply through the interface.
    ''' </summary>
    Private Sub ICustomizeDataForExportProvider_OpenFromMethod(ByVal modelSection As Solrato.XmlManagement.XmlSection, ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal fit As ModelBase) Implements ICustomizeDataForExportProvider.OpenFromMethod
        OpenFromMethod(modelSection, mode, fit)
    End Sub

    ''' <summary>
    ''' Clone me.
    ''' </summary>
    ''' <returns>A copy of me.</returns>
    ''' <remarks>not yet tested</remarks>
    Public Function Clone() As ICustomizeDataForExportProvider Implements ICustomizeDataForExportProvider.Clone
        ' Only the column definitions and the flag are copied. The clone's _reportData is
        ' empty, so it needs Init before UpdateDataForExportGrid returns anything.
        Dim cloned As New CustomizeDataForExportProvider
        If _preferredCustomColumns IsNot Nothing Then
            cloned._preferredCustomColumns = CType(_preferredCustomColumns.CloneMe(), ExportDataColumnDefinitionList)
        End If
        cloned._isDataForExportGridAvailable = _isDataForExportGridAvailable
        Return cloned
    End Function

    ''' <summary>
    ''' The count includes hidden columns and the flow column flagged as a duplicate, so it
    ''' can exceed the number of columns shown.
    ''' </summary>
    Public Function GetParameterCount() As Integer Implements ICustomizeDataForExportProvider.GetParameterCount
        'if the Report Parmaters are set: the differences (special cases for 1:1 mapping) are already erased
        If _reportData IsNot Nothing Then
            'this value may be deferent from the returned columndefinition, as it may also contain duplicates
            'duplicates may only happen in case of Flow f (ul/min), this would be always checked against the start number
            Return _reportData.Count
        Else
            Return 0
        End If
    End Function


    ''' <summary>
    ''' The _preferredCustomColumns are checked for export definition column corresponding
    ''' to the nameAndUnit parameter (name plus unit, e.g. Ka (1/Ms))
    ''' </summary>
    ''' <param name="nameAndUnit">The name and unit of the respective parameter</param>
    ''' <returns>the ExportDataColumndefinition associated with the name and unit given</returns>
    ''' <remarks></remarks>
    Private Function GetExportDataColumn(ByVal nameAndUnit As String) As ExportDataColumnDefinition
        Dim columnDefinition As ExportDataColumnDefinition = Nothing
        'the nameAndUnit may be splitted up at name"(unit)" (CG, Flow) or completely (normally)
        Dim nameUnitSplitted As String() = nameAndUnit.Split(New Char() {"("c, ")"c}, StringSplitOptions.RemoveEmptyEntries)

        ' The first lookup compares name and unit separately, so spacing around the
        ' brackets does not matter. Only the first matching definition is used.
        If nameUnitSplitted.Length > 1 Then
            'this is the case for CG, Flow and Ki
            Dim collectionAssociatedMatches = _preferredCustomColumns.Select(Function(item) item).Where(Function(item) item.Name = nameUnitSplitted.ElementAt(0).Trim() And _
                                                                                                                                       item.Unit = nameUnitSplitted.ElementAt(1).Trim())
            If collectionAssociatedMatches.Count > 0 Then
                columnDefinition = collectionAssociatedMatches.FirstOrDefault()
            End If
        End If

        ' The fallback runs when there is no bracketed unit or when name plus unit found
        ' nothing. It compares the whole trimmed header with NameAndUnit.
        If columnDefinition Is Nothing Then
            'normally meaning the whole unit is given - in case that none were found for CG, Flow, Ki
            'or if there was no unit in the name of the parameter
            Dim collectionAssociatedMatches = _preferredCustomColumns.Select(Function(item) item).Where(Function(item) item.NameAndUnit = nameAndUnit.Trim())
            ' The last resort compares the header with the definition Name alone, for
            ' parameters shown without a unit.
            If collectionAssociatedMatches.Count <= 0 Then
                'this is the case, if the unit is missing - just compare name (Rmax was displayed without unit)
                collectionAssociatedMatches = _preferredCustomColumns.Select(Function(item) item).Where(Function(item) item.Name = nameAndUnit.Trim())
            End If

            If collectionAssociatedMatches.Count > 0 Then
                columnDefinition = collectionAssociatedMatches.FirstOrDefault()
            End If
        End If

        ' Nothing is returned when no definition matches. Such a column keeps the
        ' visibility and index set in Init and is never touched by ApplyColumnDefinitions.
        Return columnDefinition
    End Function


End Class
#End Region
