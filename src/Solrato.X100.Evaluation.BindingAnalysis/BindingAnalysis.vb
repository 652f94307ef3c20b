' Builds bar chart data from the report points picked in its settings, shows it through a
' BarChartForm, and exports the same data as a table to Excel or XML. Settings are created on
' OnCreate or loaded from an XML section, either a saved item or a method, and the form is always
' built after the settings exist. Updates from the evaluation manager set change flags for curves,
' cycle renames and report points and then raise OnUpdateData. The flags are read and reset
' through properties. CreateBarItems turns the settings into a BarItemCollection, and
' GridForExport reads that collection in group order to lay out export rows.
Imports System.Collections.Generic
Imports System.Xml
Imports System.Windows.Forms
Imports System.Drawing
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.Data.DataManagementBase
' Util of the X100 evaluation (the data management base has a module of the same name)
Imports Util = Solrato.X100.Evaluation.[Shared].Util
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.Data
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.X100.SharedModules
Imports Solrato.Windows.Forms.ReportControl
Imports Solrato.ConfigurationManagement
Imports Solrato.ExceptionManagement
Imports Solrato.XmlManagement
Imports Syncfusion.Windows.Forms.Grid


Public Class BindingAnalysis : Inherits EvaluationItemBase

#Region "Fields"
    Private WithEvents _barChartForm As BarChartForm
    Private _settings As BindingAnalysisSettings
    Private _barItemsCol As BarItemCollection
    ''' <summary>
    ''' These three flags are only set to True in this class, in OnUpdate; clearing them is left to
    ''' callers of the matching properties.
    ''' </summary>
    Private _cyclesHaveBeenChanged As Boolean = False
    Private _reportPointsHaveBeenChanged As Boolean = False
    Private _curvesHaveBeenChanged As Boolean = False
    ''' <summary>
    ''' Filled lazily by ListOfReportPointNames and set to Nothing by OnClose, which forces a reload
    ''' on the next call.
    ''' </summary>
    Private _reportPointNames As List(Of String) ' list of all report points in files that are loaded
    ''' <summary>
    ''' Point tags have the form "file-cycle:curve"; ParsePointTag splits them with these two
    ''' separators.
    ''' </summary>
    Private Const _CYCLE_NAME_CURVE_NAME_SEPARATOR As String = ":"
    Private Const _FILE_NO_CYCLE_NAME_SEPARATOR As String = "-"
#End Region

#Region "Events"
    Friend Event OnShow(ByVal MDIParent As Form)
    Friend Event OnCloseWindow()
    Friend Event OnUpdateData()
#End Region

#Region "Methods for creation, updating, etc."
    Protected Overrides Sub Initialize()
    End Sub

    ''' <summary>
    ''' The close event is raised before the form field is cleared, so handlers still run while the
    ''' form reference is set.
    ''' </summary>
    Protected Overrides Sub OnClose()
        _settings = Nothing
        _barItemsCol = Nothing
        _reportPointNames = Nothing

        RaiseEvent OnCloseWindow()
        _barChartForm = Nothing
    End Sub

    ''' <summary>
    ''' Picks the first free name: if "Bar Chart" is rejected it tries "Bar Chart 2", then "Bar
    ''' Chart 3", and so on. The form constructor may set cancel through the ByRef argument.
    ''' </summary>
    Protected Overrides Sub OnCreate(ByVal parent As System.Windows.Forms.Form, ByRef cancel As Boolean)
        Dim barChartNumber As Integer = 2
        _name = "Bar Chart"
        ' The loop ends at the first name the manager accepts. The current item is passed so it
        ' can be excluded from the check.
        While _evaluationManager.VerifyEvaluationItemName(Me, _name, "", True) = False
            _name = "Bar Chart " & barChartNumber.ToString
            barChartNumber = barChartNumber + 1
        End While
        _settings = New Evaluation.BindingAnalysis.BindingAnalysisSettings(_name, _dataReader)
        _settings.ColorBy = ColorBy.AssayStepPurpose
        _barChartForm = New Evaluation.BindingAnalysis.BarChartForm(Me, _dataReader, cancel)
    End Sub

    ''' <summary>
    ''' With no body, this returns the default value False.
    ''' </summary>
    Protected Overrides Function OnEdit(ByVal parent As System.Windows.Forms.Form) As Boolean
    End Function

    Protected Overrides Sub OnShowResults(ByVal MDIParent As System.Windows.Forms.Form)
        RaiseEvent OnShow(MDIParent)
    End Sub

    ''' <summary>
    ''' type is a bit combination, and each flag is tested with And. For example, CurvesChanged Or
    ''' CycleRenamed sets both matching flags. OnUpdateData is raised for any update once the form
    ''' exists, even when no flag matched. Before the form exists, the update is ignored completely.
    ''' </summary>
    Protected Overrides Sub OnUpdate(ByVal type As Solrato.X100.Evaluation.EvaluationManagement.UpdateType)
        If Not _barChartForm Is Nothing Then
            If (type And UpdateType.CurvesChanged) > 0 Then
                _curvesHaveBeenChanged = True
            End If
            If (type And UpdateType.CycleRenamed) > 0 Then
                _cyclesHaveBeenChanged = True
            End If
            If (type And UpdateType.ReportPointsChanged) > 0 Then
                _reportPointsHaveBeenChanged = True
            End If
            RaiseEvent OnUpdateData()
        End If
    End Sub

    ''' <summary>
    ''' Loads as a saved item (False), not from a method. The item name comes from the settings. Any
    ''' cancel set by the form constructor is ignored here.
    ''' </summary>
    Protected Overrides Sub OpenItemSpecific(ByVal section As XmlSection)
        _settings = New BindingAnalysisSettings("", _dataReader)
        _settings.LoadSettings(section, False)
        _name = _settings.BarChartName
        Dim cancel As Boolean
        _barChartForm = New Evaluation.BindingAnalysis.BarChartForm(Me, _dataReader, cancel)
    End Sub

    Protected Overrides Sub SaveItemSpecific(ByRef section As XmlSection)
        _settings.SaveSettings(section, Me.Name, _dataReader, False)
    End Sub

    ''' <summary>
    ''' Settings loaded from a method are checked before use. When VerifySettings cancels, no form
    ''' is created, so OnUpdate and updateName later do nothing for this item.
    ''' </summary>
    Protected Overrides Sub OpenFromMethodItemSpecific(ByRef section As XmlSection, _
        ByRef cancel As Boolean, ByRef message As String)
        _settings = New BindingAnalysisSettings("", _dataReader)
        _settings.LoadSettings(section, True)

        cancel = _settings.VerifySettings(CreatedByDefaultMethod Or CreatedByPublishedMethod, _
             _dataReader, Me, message)
        ' OpenedFromMethod is set whether or not verification cancelled.
        _settings.OpenedFromMethod = True
        If Not cancel Then
            _name = _settings.BarChartName
            _barChartForm = New Evaluation.BindingAnalysis.BarChartForm(Me, _dataReader, cancel)
        End If
    End Sub

    ''' <summary>
    ''' The True argument marks this as a method save. cancel is never changed here.
    ''' </summary>
    Protected Overrides Sub SaveToMethod(ByRef section As XmlSection, ByRef cancel As Boolean)
        _settings.SaveSettings(section, Me.Name, _dataReader, True)
    End Sub

    Protected Overrides Function SaveToMethodPreview(ByRef evalItemPreview As String) As Boolean
        'save all selected settings
        evalItemPreview = _settings.SaveSettingsPreview(Me.Name, _dataReader)
        Return True
    End Function

    ''' <summary>
    ''' Keeps the window name, the caption and the settings name in step with the item name. It has
    ''' no effect until a form exists.
    ''' </summary>
    Protected Overrides Sub updateName()
        If Not _barChartForm Is Nothing Then
            'update name on window
            _barChartForm.Name = MyBase.Name
            _barChartForm.Text = MyBase.Name
            'update name in settings
            _settings.BarChartName = Name
            _barChartForm.UpdateChartName()
        End If
    End Sub
#End Region

#Region "Public properties"
    Friend Property Settings() As BindingAnalysisSettings
        Get
            Return _settings
        End Get
        Set(ByVal value As BindingAnalysisSettings)
            _settings = value
        End Set
    End Property

    Friend Property BarItemsCol() As BarItemCollection
        Get
            Return _barItemsCol
        End Get
        Set(ByVal value As BarItemCollection)
            _barItemsCol = value
        End Set
    End Property

    Friend Property CyclesHaveBeenChanged() As Boolean
        Get
            Return _cyclesHaveBeenChanged
        End Get
        Set(ByVal value As Boolean)
            _cyclesHaveBeenChanged = value
        End Set
    End Property

    Friend Property ReportPointsHaveBeenChanged() As Boolean
        Get
            Return _reportPointsHaveBeenChanged
        End Get
        Set(ByVal value As Boolean)
            _reportPointsHaveBeenChanged = value
        End Set
    End Property

    Friend Property CurvesHaveBeenChanged() As Boolean
        Get
            Return _curvesHaveBeenChanged
        End Get
        Set(ByVal value As Boolean)
            _curvesHaveBeenChanged = value
        End Set
    End Property

    Friend Property ReportPointNames() As List(Of String)
        Get
            Return _reportPointNames
        End Get
        Set(ByVal value As List(Of String))
            _reportPointNames = value
        End Set
    End Property

    ''' <summary>
    ''' True only when more than one result file is loaded.
    ''' </summary>
    Friend ReadOnly Property MultipleFiles() As Boolean
        Get
            If _dataReader.NumberOfResultFiles > 1 Then
                Return True
            End If
            Return False
        End Get
    End Property
#End Region

#Region "Public methods"
    ''' <summary>
    ''' Rebuilds _barItemsCol from scratch on every call, grouped by the current GroupBy. A
    ''' DataSelection built from the selected curves, report points and cycles is passed to the data
    ''' reader. Each returned report point becomes one BarItem, and only the items that pass the
    ''' include rules are added.
    ''' </summary>
    Friend Sub CreateBarItems()

        Dim ds As New DataSelection
        For Each key As String In _settings.SelectedCurves
            ds.AddCurve(key)
        Next
        For Each name As String In _settings.SelectedReportPoints
            ds.AddReportPoint(name)
        Next
        For Each key As String In _settings.SelectedCycles
            ' Cycle keys carry both numbers, which Util splits into the file number and the cycle
            ' number.
            ds.AddCycle(Util.GetFileNumber(key), Util.GetCycleNumber(key))
        Next

        _barItemsCol = New BarItemCollection(_settings.GroupBy)
        For Each reportpoint As ReportPointItem In _dataReader.GetReportPoints(ds)
            Dim barItem As New BarItem()

            ' An item is kept only if its report point name is selected and its cycle is included.
            ' For relative response, the relative value must also be valid. Excluded items are
            ' still filled in, including the color lookup, before being dropped.
            Dim include As Boolean = True
            If Not _settings.SelectedReportPoints.Contains(reportpoint.Name) Then
                include = False
            End If
            If Not reportpoint.Curve.Cycle.IsIncluded Then
                include = False
            End If

            ' Any ResponseType other than these two strings leaves Response unset by this method.
            Select Case _settings.ResponseType
                Case "Absolute Response"
                    barItem.Response = reportpoint.AbsoluteResponse
                Case "Relative Response"
                    If reportpoint.IsRelativeResponseValid Then
                        barItem.Response = reportpoint.RelativeResponse
                    Else
                        include = False
                    End If
            End Select

            barItem.Curve = reportpoint.Curve.Name
            barItem.File = reportpoint.Curve.Cycle.FileNumber
            barItem.Cycle = reportpoint.Curve.Cycle.CycleNumber

            ' The sample name comes from the Sample keyword of the curve's first sample injection.
            ' A missing keyword or an empty value becomes "NA".
            Dim keyword As KeywordItem = reportpoint.Curve.GetKeyword(KeywordType.Sample, _
                                                 reportpoint.Curve.FirstSampleInjectionName)
            If keyword IsNot Nothing AndAlso keyword.Value <> "" Then
                barItem.SampleName = keyword.Value
            Else
                barItem.SampleName = "NA"
            End If

            barItem.ReportPoint = reportpoint.Name

            keyword = reportpoint.Curve.GetKeyword(KeywordType.Concentration, _
                                                 reportpoint.Curve.FirstSampleInjectionName)
            ' Emptiness is tested on the trimmed value, but the untrimmed value is stored.
            If keyword IsNot Nothing AndAlso keyword.Value.Trim <> "" Then
                barItem.Concentration = keyword.Value
            Else
                barItem.Concentration = "NA"
            End If

            ' Only keywords whose display name is one of the configured titration columns and
            ' whose value is non-empty are stored, keyed by that display name. GridForExport
            ' relies on this to find a column for every stored key.
            For Each oKeyword As KeywordItem In reportpoint.Curve.KeyWords
                Dim sDisplayName As String = _settings.Variables.RetrieveDisplayName(oKeyword.Key)
                If _settings.TitrationConcColumns.Contains(sDisplayName) Then
                    If oKeyword.Value <> "" Then
                        barItem.AddTitrationConcentration(sDisplayName, oKeyword.Value)
                    End If
                End If
            Next

            ' An empty or Nothing purpose becomes "NA", like the sample name and the
            ' concentration.
            barItem.Purpose = FirstDeclaredName(reportpoint.Curve.Cycle.CycleASP)
            If String.IsNullOrEmpty(barItem.Purpose) Then barItem.Purpose = "NA"

            'color
            If _settings.ColorBy = ColorBy.ReportPoint Then
                ' Each ColorBy mode looks up its own dictionary. Sample, concentration and purpose
                ' are looked up after the "NA" substitution, so "NA" serves as a key there. For
                ' any other ColorBy value, Color is left untouched.
                barItem.Color = _settings.ReportPointAndColorDict(reportpoint.Name)
            ElseIf _settings.ColorBy = ColorBy.Curve Then
                barItem.Color = _settings.CurveAndColorDict(reportpoint.Curve.Name)
            ElseIf _settings.ColorBy = ColorBy.FileAndCycle Then
                ' The file-and-cycle key is "file-cycle"; for example, file 1 and cycle 3 give
                ' "1-3".
                barItem.Color = _settings.FileAndCycleAndColorDict(reportpoint.Curve.Cycle.FileNumber.ToString & "-" & reportpoint.Curve.Cycle.CycleNumber.ToString)
            ElseIf _settings.ColorBy = ColorBy.File Then
                barItem.Color = _settings.FileAndColorDict(reportpoint.Curve.Cycle.FileNumber.ToString)
            ElseIf _settings.ColorBy = ColorBy.Cycle Then
                barItem.Color = _settings.CycleAndColorDict(reportpoint.Curve.Cycle.CycleNumber.ToString)
            ElseIf _settings.ColorBy = ColorBy.SampleName Then
                barItem.Color = _settings.SampleNameAndColorDict(barItem.SampleName)
            ElseIf _settings.ColorBy = ColorBy.Conc Then
                barItem.Color = _settings.ConcAndColorDict(barItem.Concentration)
            ElseIf _settings.ColorBy = ColorBy.AssayStepPurpose Then
                barItem.Color = _settings.AssayStepPurposeAndColorDict(barItem.Purpose)
            End If

            If include Then
                _barItemsCol.Add(barItem)
            End If
        Next
    End Sub

    ''' <summary>
    ''' An empty combo is left alone, and Nothing selects the first entry. A name that is not in the
    ''' list makes IndexOf return -1, which clears the selection.
    ''' </summary>
    Friend Sub SetDefaultComboSelection(ByVal combo As ComboBox, ByVal name As String)
        If combo.Items.Count > 0 Then
            If name Is Nothing Then
                combo.SelectedIndex = 0
            Else
                combo.SelectedIndex = combo.Items.IndexOf(name)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Several tags are shown together in one plot titled "Sensorgrams". A single tag gets its own
    ''' subtitle, which includes the file number only when several result files are loaded. The
    ''' single-tag branch expects at least one tag in the list.
    ''' </summary>
    Friend Sub ShowSensorgram(ByVal parent As Form, ByVal tagList As ArrayList)
        Dim tagString As String
        Dim curveName As String = ""
        Dim cyclenumber, filenumber As Integer
        Dim curveNameList As New List(Of String)
        Dim cycles As New List(Of CycleId)
        Dim singleSubtitle As String = ""
        Dim plotInformation As New ShowSensorgramForm(_dataReader)
        plotInformation.DisplayReportPointIDs = True ' makes sense to display ReportPointID in cycle report points in the Binding Analysis
        If tagList.Count > 1 Then
            For Each tagstring In tagList
                ParsePointTag(tagString, filenumber, cyclenumber, curveName)
                If cyclenumber.ToString <> "" And curveName <> "" Then
                    curveNameList.Add(curveName)
                    cycles.Add(New CycleId(filenumber, cyclenumber))
                End If
            Next
            ' The curve names and the cycle ids are added in matching order, so position i in one
            ' list belongs to position i in the other.
            plotInformation.AddSensorgrams(cycles, curveNameList, "Sensorgrams")
        Else
            tagString = tagList(0)
            ParsePointTag(tagString, filenumber, cyclenumber, curveName)

            If _dataReader.NumberOfResultFiles > 1 Then
                singleSubtitle = "File: " & filenumber.ToString & "      " & _
                                 "Cycle: " & cyclenumber.ToString & "      " & _
                                 "Curve: " & curveName
            Else
                singleSubtitle = "Cycle: " & cyclenumber.ToString & "      " & _
                                 "Curve: " & curveName
            End If
            plotInformation.AddSensorgram(filenumber, cyclenumber, curveName, singleSubtitle)
        End If
        ' The window opens modally at 800 by 600, with the bar chart help topic.
        plotInformation.DoModal(parent, "Sensorgrams", HelpTopicToString(HelpTopic.Binding_Analysis), 800, 600)
    End Sub

    ''' <summary>
    ''' Sets the include state of the cycle named in each tag. One CycleRenamed update is sent after
    ''' all tags are processed, which reaches OnUpdate and sets _cyclesHaveBeenChanged.
    ''' </summary>
    Friend Sub SetCurvesIncludeState(ByVal tagList As ArrayList, ByVal isIncluded As Boolean)
        Dim curveName As String = ""
        Dim cyclenumber, filenumber As Integer
        For Each tagstring As String In tagList
            ParsePointTag(tagstring, filenumber, cyclenumber, curveName)
            If cyclenumber.ToString <> "" And curveName <> "" Then
                _dataModifier.SetCycleIncludeState(filenumber, cyclenumber, isIncluded)
            End If
        Next
        _evaluationManager.Update(UpdateType.CycleRenamed)
    End Sub

    ''' <summary>
    ''' Selects files 1 to NumberOfResultFiles, but the reader is asked only on the first call.
    ''' Later calls return the cached list until it is cleared by OnClose or through the
    ''' ReportPointNames property.
    ''' </summary>
    Friend Function ListOfReportPointNames() As List(Of String)
        Dim dataSel As New DataSelection
        Dim numberOfFiles As Integer = _dataReader.NumberOfResultFiles
        Dim i As Integer
        For i = 1 To numberOfFiles
            dataSel.AddFileNumber(i)
        Next
        If _reportPointNames Is Nothing Then
            _reportPointNames = New List(Of String)
            _reportPointNames = _dataReader.ReportPointNames(dataSel)
        End If
        Return _reportPointNames
    End Function

    ''' <summary>
    ''' Looks for a child of the configuration section "CyclePurposesToRename" whose Key equals the
    ''' keyword exactly, which is a case-sensitive match. It returns that child's DisplayName, or
    ''' the keyword itself when nothing matches.
    ''' </summary>
    Friend Function GetCyclePurposeDisplayName(ByVal keyword As String) As String
        Dim groupedParameters As XmlSection = _
            DirectCast(ConfigurationManager.Instance.GetSection("CyclePurposesToRename"), XmlSection)
        Dim cycleDef1 As XmlSection
        For Each nodeDef1 As XmlNode In groupedParameters.GetChildNodes("")
            cycleDef1 = New XmlSection(nodeDef1)
            If (cycleDef1 IsNot Nothing) AndAlso (cycleDef1.GetString("Key").Equals(keyword)) Then
                Return cycleDef1.GetString("DisplayName")
            End If
        Next
        Return keyword
    End Function

#End Region

#Region "Private Methods"
    ''' <summary>
    ''' For example, "2-5:Fc1" gives file 2, cycle 5 and curve "Fc1". A tag without ":" leaves all
    ''' three outputs unchanged. Non-numeric file or cycle parts make Integer.Parse throw.
    ''' </summary>
    Private Sub ParsePointTag(ByVal pointTag As String, ByRef fileNumber As Integer, _
    ByRef cycleNumber As Integer, ByRef curveName As String)
        If pointTag.IndexOf(_CYCLE_NAME_CURVE_NAME_SEPARATOR) >= 0 Then
            Dim temp As String = pointTag.Substring(0, pointTag.IndexOf(_CYCLE_NAME_CURVE_NAME_SEPARATOR))
            fileNumber = Integer.Parse(temp.Substring(0, temp.IndexOf(_FILE_NO_CYCLE_NAME_SEPARATOR)))
            cycleNumber = Integer.Parse(temp.Substring(temp.IndexOf(_FILE_NO_CYCLE_NAME_SEPARATOR) + 1))
            curveName = pointTag.Substring(pointTag.IndexOf(_CYCLE_NAME_CURVE_NAME_SEPARATOR) + 1)
        End If
    End Sub

    ''' <summary>
    ''' The help navigator is shown relative to the bar chart form, while any error dialog is owned
    ''' by the given owner.
    ''' </summary>
    Friend Sub ShowHelpTopic(ByVal owner As Form, ByVal topic As HelpTopic, _
                     ByVal tutorial As String, ByVal openIfClosed As Boolean)
        Try
            EvaluationItemBase.ShowHelpNavigator(_barChartForm, _
                topic.ToString(), tutorial, openIfClosed)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(owner, ex)
        End Try
    End Sub

    ''' <summary>
    ''' For example, Binding_Analysis gives "Bar chart_Binding_Analysis".
    ''' </summary>
    Friend Shared Function HelpTopicToString(ByVal topic As HelpTopic) As String
        Return "Bar chart_" & topic.ToString
    End Function

#End Region

#Region "Protected Methods"
    ''' <summary>
    ''' Printing is delegated entirely to the form.
    ''' </summary>
    Protected Overrides Sub Print(ByVal e As Solrato.Windows.Forms.ReportControl.PrepareReportSectionEventArgs)
        _barChartForm.Print(e)
    End Sub

    Public Overrides Sub UpdatePrintSections()
        MyBase.ClearAllPrintSections()
        ' Only one print section exists, titled with the class name and the item name.
        MyBase.AddPrintSection("Bar Chart", _className & ": " & _name, _
                                     Evaluation.EvaluationManagement.PrintInclusionStatus.BarChart)
    End Sub

    Protected Overrides Function IncludeInExportToExcel() As Boolean
        Return True
    End Function

    Protected Overrides Function IncludeInExportToXML() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Writes the response type and group-by setting first, then either the table or a placeholder
    ''' text. The grid is built only for this export and is disposed afterwards.
    ''' </summary>
    Protected Overrides Sub ExportToExcelItem(ByVal workSheet As Solrato.X100.SharedModules.ExportToExcel.ExcelWorkSheet)
        'settings
        workSheet.InsertTextRow("Response type:", _settings.ResponseType)
        workSheet.InsertTextRow("Group by:", _settings.GroupBy.ToString)
        workSheet.InsertEmptyRows(2)

        'table
        Dim grid As GridControl = GridForExport()
        If grid.RowCount > 0 Then
            workSheet.InsertTextRow("Table")
            workSheet.InsertGrid(grid, False, False)
            workSheet.InsertEmptyRows(2)
        Else
            workSheet.InsertText("(No bar chart data)", New ExportToExcel.ExcelCell(workSheet.CurrentRowNumber, 2))
            workSheet.InsertEmptyRows(2)
        End If
        grid.Dispose()

    End Sub

    ''' <summary>
    ''' Column headers are read from row 0, columns 1 to ColCount, and data is read from row 1
    ''' onward. GridForExport always creates at least five columns, so the table section is added
    ''' even when there are no rows.
    ''' </summary>
    Protected Overrides Sub ExportToXMLItem(ByRef section As Solrato.XmlManagement.XmlSection)
        'settings
        section.AddChildNode("ResponseType", _settings.ResponseType, XmlSectionValueNodeType.Element)
        section.AddChildNode("GroupBy", _settings.GroupBy.ToString, XmlSectionValueNodeType.Element)

        Dim grid As GridControl = GridForExport()
        If grid.ColCount > 0 Then
            Dim list As New System.Collections.Specialized.StringCollection()
            For i As Integer = 1 To grid.ColCount
                list.Add(grid(0, i).Text)
            Next
            Dim tableSection As New XmlSection(Table2ExportXML.Table2XML("Table", list, Nothing, Table2ExportXML.Grid2String(grid, 1, 1, grid.RowCount, grid.ColCount)))
            section.AddChildSection(tableSection)
        End If
        grid.Dispose()
    End Sub

#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Column positions depend on the settings. With one file, a concentration column and
    ''' titrations A and B, the columns are curve 1, cycle 2, purpose 3, sample 4, conc 5, A 6, B 7,
    ''' report point 8 and response 9. With several files, the file column becomes 2 and everything
    ''' after it shifts right by one.
    ''' </summary>
    Private Function GridForExport() As GridControl
        Dim grid As New GridControl()
        Dim curveCol, fileCol, cycleCol, purposeCol, sampleCol, concCol, bindingCol As Integer
        Dim nextCol As Integer
        Dim titrationCol As New Dictionary(Of String, Integer)

        curveCol = 1
        If _dataReader.NumberOfResultFiles > 1 Then
            fileCol = 2
            cycleCol = 3
        Else
            cycleCol = 2
        End If
        ' With one file, fileCol stays 0, so the "File" header below goes into the hidden column
        ' 0.
        purposeCol = cycleCol + 1
        sampleCol = purposeCol + 1
        nextCol = sampleCol
        If _settings.HasConcColumn Then
            concCol = sampleCol + 1
            nextCol = concCol
        End If
        For Each titration As String In _settings.TitrationConcColumns
            nextCol = nextCol + 1
            titrationCol.Add(titration, nextCol)
        Next
        bindingCol = nextCol + 1
        Dim responseCol As Integer = bindingCol + 1
        grid.ColCount = responseCol
        grid.BeginUpdate()
        'hiding first model col just to have index starting from 1 instead of 0
        grid.HideCols(0) = True
        grid(0, curveCol).Text = "Curve"
        grid(0, fileCol).Text = "File"
        grid(0, cycleCol).Text = "Cycle"
        grid(0, purposeCol).Text = "Cycle Purpose"
        grid(0, sampleCol).Text = "Sample Name"
        If _settings.HasConcColumn Then grid(0, concCol).Text = "Conc " & _settings.ConcentrationUnit
        If titrationCol.Count > 0 Then
            For Each titration As String In titrationCol.Keys
                grid(0, titrationCol(titration)).Text = titration & " " & _settings.ConcentrationUnit
            Next
        End If
        grid(0, bindingCol).Text = "Report Point"
        grid(0, responseCol).Text = "Response (RU)"

        ' Rows follow the sorted group keys, and keys without an entry in the collection are
        ' skipped. The row count starts at 0 and grows by one per item, so it always matches
        ' rowIndex.
        Dim keyList As List(Of GroupByKeyItem) = _barItemsCol.GetSortedKeyList()
        Dim rowIndex As Integer = 1
        grid.Model.Data.RowCount = 0
        For Each key As GroupByKeyItem In keyList
            If _barItemsCol.ContainsKey(key) Then
                Dim barItems As List(Of BarItem) = _barItemsCol.Item(key)
                For Each barItem As BarItem In barItems
                    grid.Model.Data.RowCount += 1

                    grid.ResetVolatileData()

                    grid(rowIndex, curveCol).Text = barItem.Curve
                    If _dataReader.NumberOfResultFiles > 1 Then grid(rowIndex, fileCol).Text = barItem.File.ToString
                    grid(rowIndex, cycleCol).Text = barItem.Cycle.ToString
                    grid(rowIndex, purposeCol).Text = barItem.Purpose
                    grid(rowIndex, sampleCol).Text = barItem.SampleName
                    Dim value As Double
                    ' Only values that parse as invariant-culture numbers are written, reformatted
                    ' with the current culture. "NA" and other non-numeric text leave the cell
                    ' empty.
                    If _settings.HasConcColumn AndAlso Double.TryParse(barItem.Concentration, _
                        Globalization.NumberStyles.Float, Globalization.NumberFormatInfo.InvariantInfo, value) Then
                        grid(rowIndex, concCol).Text = value.ToString
                    End If
                    If _settings.TitrationConcColumns.Count > 0 Then
                        ' Titration keys are display names taken from TitrationConcColumns in
                        ' CreateBarItems, so each one has a column in titrationCol.
                        For Each titration As String In barItem.TitrationConc.Keys
                            If Double.TryParse(barItem.TitrationConc(titration), _
                                Globalization.NumberStyles.Float, Globalization.NumberFormatInfo.InvariantInfo, value) Then
                                grid(rowIndex, titrationCol(titration)).Text = value.ToString
                            End If
                        Next
                    End If
                    grid(rowIndex, bindingCol).Text = barItem.ReportPoint
                    grid(rowIndex, responseCol).Text = barItem.Response.ToString
                    rowIndex += 1
                Next
            End If
        Next

        grid.EndUpdate()

        Return grid
    End Function

#End Region

End Class
