' Keeps a single-choice list of the included sample series from a CalibrationFreeConc instance and
' shows the chosen series in the _sampleSeriesPreviousNext control's text. Initialize must run
' first. It stores the instance, rebuilds the select box's columns and rows, and chooses a
' starting key and index. Clicks on the previous, next or drop-down parts of the control then move
' or pick the selection in that same box. Each click copies the series' key and Index into the
' shared fields, refreshes the text and raises SelectionChanged.
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.X100.SharedModules

Public Class SeriesSelectBox

#Region "Members"

    ''' <summary>
    ''' A single box is reused across Initialize calls: its columns and items are cleared and
    ''' rebuilt each time, and the click handler moves its selection.
    ''' </summary>
    Private _sampleSeriesSelectBox As New ItemPreviousNextSelectBox(1, 0)
    Private _calibrationFreeConcInstance As CalibrationFreeConc
    ''' <summary>
    ''' Holds -1 when nothing valid is selected; otherwise it holds the series' Index property, not
    ''' the row position in the box.
    ''' </summary>
    Private _selectedSampleSeriesIndex As Integer
    ''' <summary>
    ''' Empty when nothing is selected; otherwise the hidden Key value, which is passed back to
    ''' GetSampleSeriesInfo to find the series.
    ''' </summary>
    Private _selectedSampleSeriesKey As String

#End Region

#Region "Events"

    ''' <summary>
    ''' Raised at the end of every handled click with the stored key and index, including when the
    ''' stored values did not change.
    ''' </summary>
    Friend Event SelectionChanged(ByVal selectedSampleSeriesKey As String, ByVal selectedSampleSeriesIndex As String)

#End Region

#Region "Properties"

    ''' <summary>
    ''' Get/set user's selection on enabled or disabled state.
    ''' </summary>
    Friend Property SelectionEnabled() As Boolean
        Get
            Return _sampleSeriesPreviousNext.Enabled
        End Get
        Set(ByVal value As Boolean)
            _sampleSeriesPreviousNext.Enabled = value

            ' Disabling also blanks the text, so a disabled control shows no stale series name;
            ' enabling leaves the text as it is.
            If Not value Then
                _sampleSeriesPreviousNext.Text = ""
            End If
        End Set
    End Property

    ''' <summary>
    ''' Get the Index of the currently selected sample series 
    ''' </summary>
    ''' <remarks>
    ''' For "pure" sample series analysis only.
    ''' </remarks>
    Friend ReadOnly Property SelectedSampleSeriesIndex() As Integer
        Get
            Return _selectedSampleSeriesIndex
        End Get
    End Property

    Friend ReadOnly Property SelectedSampleSeriesKey() As String
        Get
            Return _selectedSampleSeriesKey
        End Get
    End Property

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' setSelectBoxText decides only whether the name is shown and the control enabled. The
    ''' selection and the stored fields are set either way.
    ''' </summary>
    Friend Sub Initialize(ByVal calibrationFreeConcInstance As CalibrationFreeConc, ByVal sampleSeriesKey As String, ByVal setSelectBoxText As Boolean)

        Dim selectedSampleSeriesInfo As SampleSeriesInformation = Nothing
        Dim tmpSelectBoxString As String = String.Empty
        Dim selected As String = String.Empty

        _calibrationFreeConcInstance = calibrationFreeConcInstance

        'Populate select box for chosing which sample series
        _sampleSeriesSelectBox.ClearColumns()
        _sampleSeriesSelectBox.ClearItems()
        _sampleSeriesSelectBox.AllowMultiSelect = False
        ' Key goes in first so that item 0 of a selection is the series key, which both Initialize
        ' and the click handler turn back into a SampleSeriesInformation.
        _sampleSeriesSelectBox.AddColumn("Key", False)
        _sampleSeriesSelectBox.AddColumn(My.Resources.HEADER_COL_FILE, False)
        _sampleSeriesSelectBox.AddColumn(My.Resources.HEADER_COL_CURVE, False)
        _sampleSeriesSelectBox.AddColumn(My.Resources.HEADER_COL_LIGAND, False)
        _sampleSeriesSelectBox.AddColumn(My.Resources.HEADER_COL_SAMPLE, False)

        'These units must be added before the columns are hided, otherwise the order will not be correct!!!
        '"Temp" is short for Temperature, this is more space-saving during layout
        Dim temperatureString As String = My.Resources.HEADER_COL_TEMP + " (" + CalibrationFreeConcSettings.TemperatureUnit + ")"
        ' Each built header string is reused below as a row dictionary key, so row keys match
        ' these column names exactly.
        _sampleSeriesSelectBox.AddColumn(temperatureString, True)

        Dim molecularWeightString As String = My.Resources.HEADER_COL_MOLECULAR_WEIGHT + " (" + CalibrationFreeConcSettings.MWUnit + ")"
        _sampleSeriesSelectBox.AddColumn(molecularWeightString, True)

        Dim diffusionConstantUnitString As String = My.Resources.HEADER_COL_DIFFUSION + " (" + CalibrationFreeConcSettings.DiffusionConstantUnit + ")"
        _sampleSeriesSelectBox.AddColumn(diffusionConstantUnitString, True)

        _sampleSeriesSelectBox.HideColumn("Key")


        Dim sampleSeriesInfoList As ArrayList = _calibrationFreeConcInstance.GetSampleSeriesInfoList()
        Dim includedStudiesCount As Integer = 0
        For Each aSampleSeriesInfo As SampleSeriesInformation In sampleSeriesInfoList

            selectedSampleSeriesInfo = aSampleSeriesInfo

            ' Only Included series become rows. includedStudiesCount counts them and then picks
            ' the empty, keyed or first-row branch.
            If selectedSampleSeriesInfo.Included Then

                Dim aNewRow As New Dictionary(Of String, Object)
                aNewRow.Add("Key", selectedSampleSeriesInfo.Key)
                aNewRow.Add(My.Resources.HEADER_COL_FILE, selectedSampleSeriesInfo.FileNumber)
                aNewRow.Add(My.Resources.HEADER_COL_CURVE, selectedSampleSeriesInfo.Curve)
                aNewRow.Add(My.Resources.HEADER_COL_LIGAND, selectedSampleSeriesInfo.Ligand)
                aNewRow.Add(My.Resources.HEADER_COL_SAMPLE, selectedSampleSeriesInfo.Sample)
                aNewRow.Add(temperatureString, selectedSampleSeriesInfo.Temp)
                ' Molecular weight and diffusion constant are shown as strings formatted to three
                ' significant digits; the other columns keep their raw values.
                aNewRow.Add(molecularWeightString, Solrato.X100.SharedModules.NumberFormatter.FormatToSignificantDigits(selectedSampleSeriesInfo.MolecularWeight, 3, Nothing))
                aNewRow.Add(diffusionConstantUnitString, Solrato.X100.SharedModules.NumberFormatter.FormatToSignificantDigits(selectedSampleSeriesInfo.DiffusionConstant, 3, Nothing))
                _sampleSeriesSelectBox.AddItem(aNewRow)
                includedStudiesCount += 1

            End If

        Next
        ' A key that is unknown or that names an excluded series is dropped here, so the keyed
        ' branch runs only for a series that has a row in the box.
        selectedSampleSeriesInfo = _calibrationFreeConcInstance.GetSampleSeriesInfo(sampleSeriesKey)

        If IsNothing(selectedSampleSeriesInfo) OrElse Not selectedSampleSeriesInfo.Included Then
            sampleSeriesKey = ""
            _selectedSampleSeriesIndex = -1
        End If

        'Populate select box for chosing which sample series
        ' - if no included sample series
        If 0 = includedStudiesCount Then
            ' With no rows, the key and index are reset and the text stays empty.
            tmpSelectBoxString = ""
            _selectedSampleSeriesKey = ""
            _selectedSampleSeriesIndex = -1


            ' - if doing analysis of pooled sample series
        ElseIf sampleSeriesKey.Length > 0 Then
            ' Selects the row whose hidden Key matches, while the stored index comes from the
            ' series info rather than from the row position.
            _sampleSeriesSelectBox.SetSelection(sampleSeriesKey)
            selectedSampleSeriesInfo = _calibrationFreeConcInstance.GetSampleSeriesInfo(sampleSeriesKey)
            _selectedSampleSeriesKey = sampleSeriesKey
            _selectedSampleSeriesIndex = selectedSampleSeriesInfo.Index
            tmpSelectBoxString = CalibrationFreeConc.GetSampleSeriesName(selectedSampleSeriesInfo)

            ' - if nothing selected, select the first one
        Else
            ' Falls back to the first row and reads its hidden key back from the selection.
            _sampleSeriesSelectBox.SetSelection(ItemPreviousNextSelectType.SelectFirst)
            Dim mySelectedItems As ArrayList = _sampleSeriesSelectBox.GetSelection()

            If mySelectedItems.Count > 0 AndAlso mySelectedItems(0).ToString() <> "" Then
                selected = CType(mySelectedItems(0), String)

                ' The outer variable is the loop iterator, so after Exit For it holds the matching
                ' series, whose Index and Key are stored next.
                For Each selectedSampleSeriesInfo In sampleSeriesInfoList
                    If selectedSampleSeriesInfo.Key.CompareTo(selected) = 0 Then
                        _selectedSampleSeriesKey = selected
                        Exit For
                    End If
                Next

                _selectedSampleSeriesIndex = selectedSampleSeriesInfo.Index
                _selectedSampleSeriesKey = selectedSampleSeriesInfo.Key
            Else
                tmpSelectBoxString = ""
            End If
        End If

        If includedStudiesCount > 0 Then

            If setSelectBoxText Then
                _sampleSeriesPreviousNext.Enabled = True
                tmpSelectBoxString = CalibrationFreeConc.GetSampleSeriesName(selectedSampleSeriesInfo)
            Else
                _sampleSeriesPreviousNext.Enabled = False
            End If


            ' With several result files, the file number is put before the name; for example, file
            ' 2 and name X give "File: 2     X". With a single file, the File column is hidden
            ' instead.
            If CalibrationFreeConcSettings.MoreThanOneResultFile Then
                If setSelectBoxText Then
                    tmpSelectBoxString = "File: " & _calibrationFreeConcInstance.GetSampleSeriesInfo(_selectedSampleSeriesKey).FileNumber & "     " & tmpSelectBoxString
                End If
            Else
                _sampleSeriesSelectBox.HideColumn(My.Resources.HEADER_COL_FILE)
            End If

        End If

        _sampleSeriesPreviousNext.Text = tmpSelectBoxString

        ' This repeats the enable rule and also disables the control when there are no rows, a
        ' case the block above skips.
        If includedStudiesCount > 0 AndAlso setSelectBoxText Then
            _sampleSeriesPreviousNext.Enabled = True
        Else
            _sampleSeriesPreviousNext.Enabled = False
        End If


    End Sub


#End Region

#Region "_sampleSeriesPreviousNext Events"

    ''' <summary>
    ''' Previous and next move the selection within the box, and drop-down opens it modeless for a
    ''' direct pick. After either, the text is rebuilt from the box's current selection and
    ''' SelectionChanged is raised. Any exception is shown in a dialog over Parent and does not
    ''' propagate.
    ''' </summary>
    Private Sub _sampleSeriesPreviousNext_Click(ByVal [caller] As ItemPreviousNext, ByVal clickType As ItemPreviousNextClickType) Handles _sampleSeriesPreviousNext.Click
        Dim selectSelectBoxType As ItemPreviousNextSelectType
        Dim selectedItems As New ArrayList
        Dim newSelected As String = String.Empty
        Dim selectBoxString As String = String.Empty
        Dim selectedSSInfo As SampleSeriesInformation

        Try

            Select Case clickType
                Case ItemPreviousNextClickType.PreviousClick, ItemPreviousNextClickType.NextClick
                    If clickType = ItemPreviousNextClickType.PreviousClick Then
                        selectSelectBoxType = ItemPreviousNextSelectType.SelectPrevious
                    Else
                        selectSelectBoxType = ItemPreviousNextSelectType.SelectNext
                    End If

                    ' This overload fills selectedItems with the new row's values, with the hidden
                    ' key as item 0.
                    _sampleSeriesSelectBox.SetSelection(selectSelectBoxType, selectedItems)

                    newSelected = selectedItems(0).ToString()
                    selectedSSInfo = _calibrationFreeConcInstance.GetSampleSeriesInfo(newSelected)
                    ' An unknown key leaves the stored fields unchanged, but the text refresh and
                    ' the event below still run.
                    If selectedSSInfo Is Nothing Then
                        Exit Select
                    End If
                    _selectedSampleSeriesIndex = selectedSSInfo.Index
                    _selectedSampleSeriesKey = selectedSSInfo.Key
                Case ItemPreviousNextClickType.DropDownClick
                    'Create and show select box for sample series
                    _sampleSeriesSelectBox.DoModeless([caller].AlignmentControl, selectedItems, [caller].MinWidth)

                    ' Set the returned Index
                    If selectedItems.Count > 0 Then
                        newSelected = selectedItems(0).ToString()
                        ' An empty key returned by the box counts as no pick, so the stored
                        ' selection is kept.
                        If newSelected <> "" Then
                            selectedSSInfo = _calibrationFreeConcInstance.GetSampleSeriesInfo(newSelected)
                            _selectedSampleSeriesIndex = selectedSSInfo.Index
                            _selectedSampleSeriesKey = selectedSSInfo.Key
                        End If
                    End If
            End Select

            ' The text follows the box's own selection after the move, even when the stored fields
            ' were not updated.
            selectedItems = _sampleSeriesSelectBox.GetSelection()
            If selectedItems.Count > 0 AndAlso selectedItems(0).ToString() <> "" Then
                newSelected = selectedItems(0).ToString()
                selectedSSInfo = _calibrationFreeConcInstance.GetSampleSeriesInfo(newSelected)


                selectBoxString = CalibrationFreeConc.GetSampleSeriesName(selectedSSInfo)

                If CalibrationFreeConcSettings.MoreThanOneResultFile Then
                    ' The file prefix is looked up through the stored key, while the name comes
                    ' from the box's selected key.
                    selectBoxString = "File: " & _calibrationFreeConcInstance.GetSampleSeriesInfo(_selectedSampleSeriesKey).FileNumber & "     " & selectBoxString
                End If

                _sampleSeriesPreviousNext.Text = selectBoxString
            Else
                _sampleSeriesPreviousNext.Text = ""
            End If

            RaiseEvent SelectionChanged(_selectedSampleSeriesKey, _selectedSampleSeriesIndex)

        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.Parent, ex)
        End Try
    End Sub

#End Region

End Class
