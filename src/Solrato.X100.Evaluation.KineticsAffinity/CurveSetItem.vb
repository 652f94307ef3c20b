' Holds the sensorgram subsets of one sample, one subset per Rmax value, together with the sample
' name and temperature. Each subset is renumbered by UpdateSubsetIndices whenever subsets are
' added, removed or loaded, so its index matches its list position. The list box shows one "Rmax
' N" entry per subset, and the selection methods turn that text or its position back into a list
' index. Charting, blank subtraction and report point updates are passed on to each subset in list
' order, and Open and Save write the subsets as sections numbered Subset0, Subset1 and so on.
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.XmlManagement

#Region " Class: CurveSetItem "

' ----------------------------------------------------------------------------------------------------
'''<summary>The CurveSetItem holds one or more sub-sets of sensorgrams representing one or more
'''Rmax values, for a set of one sample. </summary>
' ----------------------------------------------------------------------------------------------------

Public Class CurveSetItem
    Implements IEnumerable, IDisposable

#Region " Member declarations "
    'Used for populating the sensorgram listbox and the analysis manager
    Private _subSets As Generic.List(Of SampleSubSetItem)

    Private _sampleName As String
    Private _temperature As Integer

    Private Const _SECTION_CURVE_SET As String = "CurveSet"
    Private Const _SECTION_SAMPLE_NAME As String = "SampleName"
    Private Const _SECTION_TEMPERATURE As String = "Temperature"
    Private Const _SECTION_SUBSET As String = "Subset"
#End Region

#Region " Constructor "

    Public Sub New()
        MyBase.New()
        _subSets = New Generic.List(Of SampleSubSetItem)()
    End Sub

#End Region

#Region " Public methods "

    ''' <summary>
    ''' With a single subset the color is left Empty, so the subset picks its own coloring; with
    ''' several, each subset gets the color for its index, so the colors stay the same between
    ''' redraws.
    ''' </summary>
    Friend Sub DisplayInChart(ByVal chart As KinChartControl, ByVal displayRpts As Boolean)
        Dim multipleSubSets As Boolean = _subSets.Count > 1
        Dim color As Drawing.Color
        For Each subset As SampleSubSetItem In _subSets
            If NoSubsets = 1 Then
                color = Drawing.Color.Empty
            Else
                color = KineticsAffinity.GetColor(subset.SubsetIndex)
            End If
            subset.DisplayIncludedInChart(chart, color, multipleSubSets, displayRpts)
        Next
    End Sub

    ''' <summary>
    ''' Uses the same color rule as DisplayInChart, so a subset has the same color in both charts.
    ''' </summary>
    Friend Sub DisplayRptResponseVsMolarConcentration(ByVal chart As KinChartControl)
        Dim color As Drawing.Color
        For Each subset As SampleSubSetItem In _subSets
            If NoSubsets = 1 Then
                color = Drawing.Color.Empty
            Else
                color = KineticsAffinity.GetColor(subset.SubsetIndex)
            End If
            subset.DisplayRptResponseVsMolarConcentration(chart, color)
        Next
    End Sub

    Friend Sub IncludeAllCurves()
        For Each subSet As SampleSubSetItem In _subSets
            subSet.SetAllCurvesIncludeState(True)
        Next
    End Sub

    ' ----------------------------------------------------------------------------------------------------
    '''<summary>
    ''' Copies the current curve set item into a new <see cref="CurveSetItem">curve set item</see> object.
    '''</summary>
    '''
    ''' <param name="removeExcluded">Declares if the new curve set item should contain the 
    ''' curves that are currently excluded. </param>
    ''' 
    ''' <returns>Returns the new <see cref="CurveSetItem">curve set item</see>.</returns>
    ' ----------------------------------------------------------------------------------------------------
    Friend Function Copy(ByVal removeExcluded As Boolean) As CurveSetItem
        ' Name and temperature are set directly, and each subset is copied by its own Copy, which
        ' also receives removeExcluded.
        Dim retSet As New CurveSetItem()
        retSet._temperature = Me._temperature
        retSet._sampleName = Me._sampleName
        For Each subSet As SampleSubSetItem In _subSets
            retSet._subSets.Add(subSet.Copy(removeExcluded))
        Next
        Return retSet
    End Function

    ''' <summary>
    ''' Gives each subset its position as its index (0, 1, 2, ...). Callers run this after every
    ''' change to the list, so a subset's index, color and list box entry stay in line.
    ''' </summary>
    Private Sub UpdateSubsetIndices()
        Dim index As Integer = 0
        For Each subset As SampleSubSetItem In _subSets
            subset.SetSubsetIndex(index)
            index += 1
        Next
    End Sub

    Friend Sub AddSampleSubSet(ByVal sampleSubSet As SampleSubSetItem)
        _subSets.Add(sampleSubSet)
        UpdateSubsetIndices()
    End Sub

    ''' <summary>
    ''' Works out the index from the selected item's text, which UpdateListBox wrote: "Rmax 3" gives
    ''' the substring "3", then 3 - 1 = 2. The method depends on that exact format and needs an item
    ''' to be selected.
    ''' </summary>
    Friend Sub DeleteSampleSubSet(ByVal listBox As System.Windows.Forms.ListBox)
        Dim subsetIndex As Integer = _
            CInt(listBox.SelectedItem.ToString.Substring("Rmax ".Length)) - 1
        _subSets.RemoveAt(subsetIndex)
        UpdateSubsetIndices()
    End Sub

    Friend Sub UpdateListBox(ByVal listBox As System.Windows.Forms.ListBox)
        listBox.BeginUpdate()
        listBox.Items.Clear()
        ' Shows the numbers from 1, so row i shows "Rmax i+1". GetSelectedSubSet and
        ' DeleteSampleSubSet subtract the 1 again.
        For index As Integer = 0 To _subSets.Count - 1
            listBox.Items.Add("Rmax " & CStr(index + 1))
        Next index
        listBox.EndUpdate()
    End Sub

    Friend Function GetSelectedSubSet(ByVal listBox As System.Windows.Forms.ListBox _
                                      , ByRef selectedSubsetIndex As Integer) As SampleSubSetItem
        ' Uses the same text to index conversion as DeleteSampleSubSet. The index is also returned
        ' through the ByRef parameter.
        selectedSubsetIndex = CInt(listBox.SelectedItem.ToString.Substring("Rmax ".Length)) - 1
        Return _subSets(selectedSubsetIndex)
    End Function

    Friend Function GetSelectedSubsets(ByVal listbox As System.Windows.Forms.ListBox) As ArrayList
        ' Passes Nothing for the index array, so only the list of subsets matters to callers of
        ' this overload.
        Return GetSelectedSubsets(listbox, Nothing)
    End Function

    Friend Function GetSelectedSubsets(ByVal listbox As System.Windows.Forms.ListBox, _
                                       ByRef selectedSubsetsIndices() As Integer) As ArrayList
        Dim selectedSubsets As New ArrayList()
        ' The array is sized to the number of selected rows; an empty selection gives an array of
        ' length zero.
        ReDim selectedSubsetsIndices(listbox.SelectedIndices.Count - 1)
        Dim index As Integer = 0
        For Each listboxIndex As Integer In listbox.SelectedIndices
            ' Uses the list box row number directly as the subset index, which works because
            ' UpdateListBox adds one row per subset in list order.
            selectedSubsets.Add(_subSets(listboxIndex))
            selectedSubsetsIndices(index) = listboxIndex
            index += 1
        Next listboxIndex
        'This function returns a ArrayList containing the selected subsets. At UI level, it must be
        'possible to select and display multiple subsets in a listbox. At data management level, the user must be able to
        'open and exclude individual curves within a one subset, even if more subsets are selected.
        Return selectedSubsets
    End Function

    Friend Function GetSubset(ByVal subsetIndex As Integer) As SampleSubSetItem
        Return _subSets(subsetIndex)
    End Function

    Friend Function GetClonedSubset(ByVal index As Integer) As SampleSubSetItem
        ' Passing False keeps the excluded curves, so the clone has all curves of the subset.
        Return _subSets(index).Copy(False)
    End Function

    Friend Sub SetSubset(ByVal index As Integer, ByVal subset As SampleSubSetItem)
        ' The old subset is kept until the new one is in its slot and is disposed at the end. The
        ' new subset's index is not changed here.
        Dim old As SampleSubSetItem = _subSets(index)
        _subSets.RemoveAt(index)
        _subSets.Insert(index, subset)
        old.Dispose()
    End Sub

    ReadOnly Property NoSubsets() As Integer
        Get
            Return _subSets.Count
        End Get
    End Property

    ReadOnly Property NoIncludedCurves() As Integer
        Get
            ' Adds up the included-curve count of each subset; with no subsets the result is 0.
            Dim curveCount As Integer
            For Each subset As SubSetItem In _subSets
                curveCount += subset.NumberOfIncludedCurves
            Next
            Return curveCount
        End Get
    End Property

    ReadOnly Property NoCurves() As Integer
        Get
            ' Adds up the count of each subset, which is the total number of curves in all
            ' subsets.
            Dim curveCount As Integer
            For Each subset As SubSetItem In _subSets
                curveCount += subset.Count
            Next
            Return curveCount
        End Get
    End Property

    Friend ReadOnly Property SampleName() As String
        Get
            Return _sampleName
        End Get
    End Property

    Friend ReadOnly Property Temperature() As Integer
        Get
            Return _temperature
        End Get
    End Property

    Friend Sub SetSampleName(ByVal sampleName As String)
        _sampleName = sampleName
    End Sub

    Friend Sub SetTemperature(ByVal temperature As Integer)
        _temperature = temperature
    End Sub

    ' ----------------------------------------------------------------------------------------------------
    '''<summary>This function is used when checking if all curves for a selected
    '''binding and model is successfully fitted </summary>
    ' ----------------------------------------------------------------------------------------------------
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' Enumerates the subsets themselves in list order, not the curves; Curves() gives the flat
        ' list of curves.
        Return CType(_subSets, IEnumerable).GetEnumerator()
    End Function

    ''' <summary>
    ''' Appends to errorMessage and never clears it, so a caller can collect messages from several
    ''' curve sets in one string.
    ''' </summary>
    Friend Sub PerformBlankSubtraction(ByRef errorMessage As String)
        Dim subSetNo As Integer = 1
        For Each subSet As SampleSubSetItem In _subSets
            Dim errM As String = ""

            subSet.PerformBlankSubtraction(errM)

            'Defensive programming
            If errM <> "" Then
                ' The "Rmax_N" heading is added only when there are several subsets. N starts at
                ' 1, to match the list box numbering.
                If _subSets.Count > 1 Then
                    errorMessage &= "Rmax_" & subSetNo.ToString() & ControlChars.NewLine
                End If
                errorMessage &= errM & ControlChars.NewLine
            End If

            subSetNo += 1
        Next
    End Sub

    Friend Sub UpdateReportPoint(ByVal window As Integer, ByVal position As Integer, ByVal relative As EnumsAndHelp.RelativeToInjection)
        For Each subSet As SampleSubSetItem In _subSets
            subSet.UpdateReportPoint(window, position, relative)
        Next
    End Sub
#End Region

#Region " Open/Save XmlSection "

    Friend Sub Open(ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal section As XmlSection)

        ' Everything is read from the CurveSet child section written by Save.
        Dim setSection As XmlSection = section.GetSection(_SECTION_CURVE_SET)

        _sampleName = setSection.GetString(_SECTION_SAMPLE_NAME)
        _temperature = setSection.GetInteger(_SECTION_TEMPERATURE)

        Dim subSetSection As XmlSection
        Dim subSetNo As Integer = 0
        ' Reads Subset0, Subset1, ... until the next number has no section. A gap in the numbering
        ' therefore ends the read, and later sections are ignored.
        Do
            subSetSection = setSection.GetSection(_SECTION_SUBSET & subSetNo.ToString)
            If subSetSection Is Nothing Then
                Exit Do
            End If

            Dim subSet As New SampleSubSetItem()
            subSet.Open(mode, subSetSection)
            ' Loaded subsets are appended to any subsets already in the list, which are not
            ' cleared first.
            _subSets.Add(subSet)

            subSetNo += 1
        Loop

        ' Renumbers all subsets so their indices match their list positions after loading.
        UpdateSubsetIndices()
    End Sub

    Friend Sub Save(ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal section As XmlSection)
        Dim setSection As New XmlSection("<" & _SECTION_CURVE_SET & "></" & _SECTION_CURVE_SET & ">")
        ' The sample name is stored as CData, so characters that are special in XML need no
        ' escaping.
        setSection.AddChildNode(_SECTION_SAMPLE_NAME, _sampleName, XmlSectionValueNodeType.CData)
        setSection.AddChildNode(_SECTION_TEMPERATURE, _temperature)

        Dim subSetSection As XmlSection
        Dim subSetNo As Integer = 0
        ' The section numbers start at 0, in list order, the same numbering Open expects when
        ' reading back.
        For Each subSet As SampleSubSetItem In _subSets
            Dim name As String = _SECTION_SUBSET & subSetNo.ToString
            subSetSection = New XmlSection("<" & name & "></" & name & ">")
            subSet.Save(mode, subSetSection)
            setSection.AddChildSection(subSetSection)
            subSetNo += 1
        Next

        section.AddChildSection(setSection)
    End Sub
#End Region

#Region " Friend methods "

    Friend Function CurveNameForUI() As String
        ' One subset returns its name directly. With several, neighboring names are compared:
        ' names A, A, A give "A", while A, A, B give "(Multiple)".
        If NoSubsets = 1 Then
            Return GetSubset(0).CurveName
        Else
            Dim curveNames As New Specialized.StringCollection()

            For Each subset As SampleSubSetItem In _subSets
                curveNames.Add(subset.CurveName)
            Next
            For i As Integer = 0 To curveNames.Count - 2
                If curveNames(i) <> curveNames(i + 1) Then
                    Return "(Multiple)"
                End If
            Next
            Return curveNames(0)
        End If
    End Function

    Friend ReadOnly Property MaxNoInjections() As Integer
        Get
            ' Starts at -1, so a curve set with no subsets returns -1.
            Dim maxNoInj As Integer = -1
            For Each subSet As SampleSubSetItem In _subSets
                maxNoInj = System.Math.Max(maxNoInj, subSet.MaxNoInjections())
            Next
            Return maxNoInj
        End Get
    End Property

    ''' <summary>
    ''' Builds a new flat list of all curves, in subset order and then in curve order within each
    ''' subset.
    ''' </summary>
    Friend Function Curves() As Generic.List(Of KinCurveItem)
        Dim curveList As New Generic.List(Of KinCurveItem)()
        For Each subSet As SampleSubSetItem In _subSets
            For Each curve As KinCurveItem In subSet
                curveList.Add(curve)
            Next
        Next
        Return curveList
    End Function
#End Region

    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' The flag makes later calls do nothing. The subsets are disposed only when called through
        ' Dispose(), not from a finalizer.
        If Not Me.disposedValue Then
            If disposing Then
                For Each subSet As SampleSubSetItem In _subSets
                    subSet.Dispose()
                Next
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' Stops the runtime from finalizing this object again after its cleanup has run.
        GC.SuppressFinalize(Me)
    End Sub

End Class

#End Region
