' Holds the ordered sample subsets (Rmax or ligand-marker levels) of one curve set, together with
' the file number, ligand name, sample name and temperature shared by its curves. Each subset's
' SubsetIndex is kept equal to its list position by UpdateSubsetIndices. The chart colour lookup
' and the 1-based "Rmax N" list box labels both depend on that index. Open reads a CurveSet XML
' section with numbered Subset sections, and Save writes the same layout. Charting, blank
' subtraction and report point updates are passed on to every subset, and Dispose disposes each
' subset.
Option Strict On

Imports System.ComponentModel
Imports Solrato.XmlManagement
Imports Solrato.Data.EvaluationDataManagement
Imports System.Drawing
Imports System.IO
Imports System.Text
Imports System.Windows.Forms


' ----------------------------------------------------------------------------------------------------------
''' <summary>
''' Contains Curve Sets (one or more ligand level settings for a given sample. For kinetic curves the LigandLevel
''' is the Rmax level). The highest level is Kinetics, which is an array of CurveSets. The ligand level 
''' details (Rmax for kinetic curves) for a given file is contained in a CurveSet. Each group of samples with defined
''' concentrations is contained in a CurveSetItem. For affinity screen the LigandLevel
''' is the Ligand Marker level.
''' </summary>
''' ----------------------------------------------------------------------------------------------------------
Public Class CurveSetItem
    Implements IEnumerable(Of SampleSubSetItem), IDisposable

    ' Private variables
    Private _subSets As List(Of SampleSubSetItem)

    ' Private constants required to parse data from the file
    Private Const _SECTION_CURVE_SET As String = "CurveSet"
    ''' <summary>
    ''' Setting names inside the CurveSet section; FileNumber is optional on load and written only
    ''' in screen modes.
    ''' </summary>
    Private Const _SECTION_FILE_NUMBER As String = "FileNumber"
    Private Const _SECTION_LIGAND_NAME As String = "LigandName"
    Private Const _SECTION_SAMPLE_NAME As String = "SampleName"
    Private Const _SECTION_TEMPERATURE As String = "Temperature"
    ''' <summary>
    ''' Prefix only: a counter is appended, so the sections read and written are "Subset0",
    ''' "Subset1" and so on.
    ''' </summary>
    Private Const _SECTION_SUBSET As String = "Subset"

    ' ----------------------------------------------------------------------------------------------------------
    ' Public Constructors
    ' ----------------------------------------------------------------------------------------------------------
    Public Sub New()
        ' The list starts empty, so NoSubsets is 0 until Open or AddSampleSubSet adds subsets.
        _subSets = New List(Of SampleSubSetItem)
    End Sub

    ' ----------------------------------------------------------------------------------------------------------
    ' Private/.internal methods below here
    ' ----------------------------------------------------------------------------------------------------------

    Friend Sub DisplayInChart(ByVal chart As KinChartControl, ByVal displayRpts As Boolean, Optional ByVal displayBlanks As Boolean = False, Optional ByVal displaySamples As Boolean = True)

        ' Rmax numbers are only added to the chart labels when there are at least two subsets; a
        ' lone subset is drawn unnumbered.
        Dim includeRmaxNumbers As Boolean = (Me._subSets.Count > 1)

        For Each subset As SampleSubSetItem In _subSets
            ' Get the colour for this Rmax level, if there is more than one subset, 
            ' else use the curve colour
            Dim colour As Color

            ' Assigning Nothing gives the empty default Color; with several subsets the colour is
            ' keyed by SubsetIndex, so it follows list position.
            If (NoSubsets = 1) Then
                colour = Nothing
            Else
                ' Get the colour for this Rmax level, if there is more than one subset, 
                ' else use the curve colour
                colour = KineticsAffinity.GetColor(subset.SubsetIndex)
            End If

            If displaySamples Then
                subset.DisplayIncludedInChart(chart, colour, includeRmaxNumbers, displayRpts)
            End If

            If displayBlanks Then
                ' Blanks are drawn with False as the second argument, independent of displayRpts.
                subset.DisplayBlanksInChart(chart, False)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Uses the same colour rule as DisplayInChart and has each subset plot its report-point
    ''' response against molar concentration.
    ''' </summary>
    Friend Sub DisplayRptResponseVsMolarConcentration(ByVal chart As KinChartControl)
        For Each subset As SampleSubSetItem In _subSets
            ' Get the colour for this Rmax level, if there is more than one subset, 
            ' else use the curve colour
            Dim colour As Color

            If (NoSubsets = 1) Then
                colour = Nothing
            Else
                ' Get the colour for this Rmax level, if there is more than one subset, 
                ' else use the curve colour
                colour = KineticsAffinity.GetColor(subset.SubsetIndex)
            End If
            subset.DisplayRptResponseVsMolarConcentration(chart, colour)
        Next
    End Sub

    ''' <summary>
    ''' Marks every curve in every subset as included, undoing any earlier exclusions.
    ''' </summary>
    Friend Sub IncludeAllCurves()

        For Each subSet As SampleSubSetItem In _subSets
            subSet.SetAllCurvesIncludeState(True)
        Next

    End Sub


    ''' <summary>
    ''' Copies the header fields directly and adds a SampleSubSetItem.Copy of each subset in order,
    ''' passing removeExcluded through; the copies are added straight to the list, so
    ''' UpdateSubsetIndices is not run for them.
    ''' </summary>
    Friend Function Copy(ByVal removeExcluded As Boolean) As CurveSetItem

        Dim newCurveSet As New CurveSetItem
        newCurveSet._fileNumber = _fileNumber
        newCurveSet._ligandName = _ligandName
        newCurveSet._temperature = _temperature
        newCurveSet._sampleName = _sampleName

        For Each subSet As SampleSubSetItem In _subSets
            newCurveSet._subSets.Add(subSet.Copy(removeExcluded))
        Next
        Return newCurveSet

    End Function

    ''' <summary>
    ''' Renumbers subsets 0, 1, 2… in list order; it must run after any add or removal. For example,
    ''' deleting the second of three subsets moves the third from index 2 to 1.
    ''' </summary>
    Private Sub UpdateSubsetIndices()
        Dim index As Integer = 0

        For Each subSet As SampleSubSetItem In _subSets
            subSet.SetSubsetIndex(index)
            index += 1
        Next
    End Sub

    Friend Sub AddSampleSubSet(ByVal sampleSubSet As SampleSubSetItem)
        _subSets.Add(sampleSubSet)
        UpdateSubsetIndices()
    End Sub

    Friend Sub DeleteSampleSubSet(ByVal listBox As ListBox)
        ' Parses the label written by UpdateListBox: "Rmax 3" leaves "3" after the prefix, giving
        ' list index 2. A selected item is required, because a Nothing SelectedItem makes ToString
        ' throw.
        Dim index As Integer = CInt(listBox.SelectedItem.ToString.Substring("Rmax ".Length())) - 1
        _subSets.RemoveAt(index)
        UpdateSubsetIndices()
    End Sub

    ''' <summary>
    ''' Rebuilds the labels as 1-based "Rmax 1" to "Rmax N" in list order, and the label parsers
    ''' depend on this format; BeginUpdate and EndUpdate hold repainting until all items are in.
    ''' </summary>
    Friend Sub UpdateListBox(ByVal listBox As ListBox)
        listBox.BeginUpdate()
        listBox.Items.Clear()

        For index As Integer = 0 To _subSets.Count - 1
            listBox.Items.Add("Rmax " & CStr(index + 1))
        Next

        listBox.EndUpdate()

    End Sub

    ''' <summary>
    ''' Uses the same label parse as DeleteSampleSubSet and also returns the 0-based index through
    ''' the ByRef argument.
    ''' </summary>
    Friend Function GetSelectedSubSet(ByVal listBox As ListBox, ByRef selectedSubsetIndex As Integer) As SampleSubSetItem
        selectedSubsetIndex = CInt(listBox.SelectedItem.ToString.Substring("Rmax ".Length())) - 1
        Return _subSets.Item(selectedSubsetIndex)
    End Function


    ''' <summary>
    ''' Convenience overload that discards the index array.
    ''' </summary>
    Friend Function GetSelectedSubsets(ByVal listbox As ListBox) As ArrayList
        Dim selectedsubsetsIndices() As Integer = Nothing
        Return GetSelectedSubsets(listbox, selectedsubsetsIndices)
    End Function

    ''' <summary>
    ''' Takes list box row positions as subset indices, so the rows must be in _subSets order, as
    ''' UpdateListBox writes them. With no selection, ReDim to -1 gives an empty array and an empty
    ''' ArrayList.
    ''' </summary>
    Friend Function GetSelectedSubsets(ByVal listbox As ListBox, ByRef selectedSubsetsIndices() As Integer) As ArrayList
        Dim subsets As New ArrayList

        ReDim selectedSubsetsIndices(listbox.SelectedIndices.Count - 1)

        Dim selectedCurveIndex As Integer = 0
        For Each index As Integer In listbox.SelectedIndices
            subsets.Add(_subSets(index))
            selectedSubsetsIndices(selectedCurveIndex) = index
            selectedCurveIndex += 1
        Next

        Return subsets
    End Function

    ''' <summary>
    ''' The index goes straight to the list, so an out-of-range value throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Friend Function GetSubset(ByVal subsetIndex As Integer) As SampleSubSetItem
        Return Me._subSets(subsetIndex)
    End Function

    ''' <summary>
    ''' Passes False to Copy, so excluded curves are kept in the returned subset.
    ''' </summary>
    Friend Function GetClonedSubset(ByVal index As Integer) As SampleSubSetItem
        Return _subSets(index).Copy(False)
    End Function

    ''' <summary>
    ''' Replaces the subset at the same position, so no renumbering is run; the old subset is
    ''' disposed afterwards, so callers must not keep using it.
    ''' </summary>
    Friend Sub SetSubset(ByVal index As Integer, ByVal subset As SampleSubSetItem)
        Dim oldSubSet As SampleSubSetItem = _subSets(index)
        _subSets.RemoveAt(index)
        _subSets.Insert(index, subset)
        oldSubSet.Dispose()
    End Sub

    ' ----------------------------------------------------------------------------------------------------------
    ' Public properties/methods below here
    ' ----------------------------------------------------------------------------------------------------------

    Public ReadOnly Property NoSubsets() As Integer
        Get
            Return _subSets.Count
        End Get
    End Property

    Public ReadOnly Property NoIncludedCurves() As Integer
        Get
            ' Adds up the included-curve counts of all subsets; an empty set gives 0.
            Return _subSets.Sum(Function(s) s.NumberOfIncludedCurves)
        End Get
    End Property

    Public ReadOnly Property FileNumber() As Integer
        Get
            Return _fileNumber
        End Get
    End Property
    ''' <summary>
    ''' Holds -1 after Open when the file had no FileNumber setting.
    ''' </summary>
    Private _fileNumber As Integer


    Public ReadOnly Property LigandName() As String
        Get
            Return _ligandName
        End Get
    End Property
    Private _ligandName As String

    Public ReadOnly Property SampleName() As String
        Get
            Return _sampleName
        End Get
    End Property
    Private _sampleName As String

    Public ReadOnly Property Temperature() As Integer
        Get
            Return _temperature
        End Get
    End Property
    Private _temperature As Integer


    ''' <summary>
    ''' These setters change only this object; subsets that received the values in Open keep their
    ''' own copies.
    ''' </summary>
    Friend Sub SetFileNumber(ByVal fileNumber As Integer)
        _fileNumber = fileNumber
    End Sub

    Friend Sub SetLigandName(ByVal ligandName As String)
        _ligandName = ligandName
    End Sub

    Friend Sub SetSampleName(ByVal sampleName As String)
        _sampleName = sampleName
    End Sub

    Friend Sub SetTemperature(ByVal temperature As Integer)
        _temperature = temperature
    End Sub


    ' ----------------------------------------------------------------------------------------------------------
    'Enumerator implementation copied from Graph Set:
    ' ----------------------------------------------------------------------------------------------------------

    ''' <summary>
    ''' Gets a new enumerator to enumerate through the subsets.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' Both enumerators walk the subsets in list order, which is also the SubsetIndex order.
        Return _subSets.GetEnumerator
    End Function

    Public Overloads Function GetEnumerator1() As System.Collections.Generic.IEnumerator(Of SampleSubSetItem) Implements System.Collections.Generic.IEnumerable(Of SampleSubSetItem).GetEnumerator
        Return _subSets.GetEnumerator
    End Function

    ''' <summary>
    ''' Appends to whatever errorMessage already holds. A failing subset adds an "Rmax_N" header, N
    ''' being its 1-based position, but only when there are several subsets. For example, if the
    ''' second of three fails, this gives "Rmax_2" and then its message. If every subset succeeds,
    ''' the text is unchanged.
    ''' </summary>
    Friend Sub PerformBlankSubtraction(ByRef errorMessage As String)
        Dim subsetcounter As Integer = 1
        For Each subset As SampleSubSetItem In _subSets
            Dim subsetErrorMessage As String = ""
            subset.PerformBlankSubtraction(subsetErrorMessage, True)
            If subsetErrorMessage <> "" Then
                If _subSets.Count > 1 Then
                    errorMessage &= "Rmax_" & subsetcounter.ToString() & vbCrLf
                End If
                errorMessage &= subsetErrorMessage & vbCrLf
            End If
            subsetcounter = subsetcounter + 1
        Next
    End Sub

    ''' <summary>
    ''' Applies the same window, position and injection reference to every subset.
    ''' </summary>
    Friend Sub UpdateReportPoint(ByVal window As Integer, ByVal position As Integer, ByVal relative As EnumsAndHelp.RelativeToInjection)

        For Each subSet As SampleSubSetItem In _subSets
            subSet.UpdateReportPoint(window, position, relative)
        Next

    End Sub


    ' =================== File Load / Save Functions: =============================


    Friend Sub Open(ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal section As XmlSection, ByVal reader As BinaryReader, ByVal dataReader As DataReader)

        ' If the CurveSet section is missing, the object keeps its current values and subsets.
        Dim curveSetSection As XmlSection = section.GetSection(_SECTION_CURVE_SET)

        If curveSetSection IsNot Nothing Then

            If curveSetSection.ContainsSetting(_SECTION_FILE_NUMBER) Then
                ' FileNumber is only saved in screen modes, so its absence is normal and is stored
                ' as -1.
                _fileNumber = curveSetSection.GetInteger(_SECTION_FILE_NUMBER)
            Else
                _fileNumber = -1
            End If

            _ligandName = curveSetSection.GetString(_SECTION_LIGAND_NAME)
            _sampleName = curveSetSection.GetString(_SECTION_SAMPLE_NAME)
            _temperature = curveSetSection.GetInteger(_SECTION_TEMPERATURE)

            Dim counter As Integer = 0
            Dim subSetSection As XmlSection

            ' Reads Subset0, Subset1… until the first missing number, so a gap stops loading even
            ' if higher numbers exist; new subsets are appended after any already present.
            Do
                subSetSection = curveSetSection.GetSection(_SECTION_SUBSET & counter.ToString)
                If subSetSection Is Nothing Then Exit Do

                Dim subSet As New SampleSubSetItem
                ' Each subset receives the header values just read, plus the same reader and
                ' dataReader, in order.
                subSet.Open(_fileNumber, _ligandName, _sampleName, _temperature, mode, subSetSection, reader, dataReader)

                _subSets.Add(subSet)
                counter += 1
            Loop

            ' Renumbers once after loading, so each SubsetIndex matches its list position.
            UpdateSubsetIndices()

        End If

    End Sub


    Friend Sub Save(ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal section As XmlSection, ByVal writer As BinaryWriter)

        ' New sections are created in the parent section's XmlDocument so they can be attached to
        ' it.
        Dim doc As System.Xml.XmlDocument = section.Document

        Dim curveSet As XmlSection = Util.CreateSection(_SECTION_CURVE_SET, doc)
        ' FileNumber is written only for AffinityScreen and KineticScreen, matching the optional
        ' read in Open.
        If mode = EnumsAndHelp.KineticsAffinityMode.AffinityScreen OrElse mode = EnumsAndHelp.KineticsAffinityMode.KineticScreen Then
            curveSet.AddChildNode(_SECTION_FILE_NUMBER, _fileNumber)
        End If
        curveSet.AddChildNode(_SECTION_LIGAND_NAME, _ligandName, XmlSectionValueNodeType.element)
        curveSet.AddChildNode(_SECTION_SAMPLE_NAME, _sampleName, XmlSectionValueNodeType.element)
        curveSet.AddChildNode(_SECTION_TEMPERATURE, _temperature)

        Dim counter As Integer = 0

        For Each subSet As SampleSubSetItem In _subSets
            ' Numbers sections by list position, which is the same order Open reads them back in.
            Dim subSetSection As XmlSection = Util.CreateSection(_SECTION_SUBSET + counter.ToString(), doc)
            ' The same writer is shared by all subsets, so their data goes to it in list order.
            subSet.Save(mode, subSetSection, writer)
            curveSet.AddChildSection(subSetSection)

            counter += 1
        Next

        ' The curve set is attached only after all subset sections have been added to it.
        section.AddChildSection(curveSet)

    End Sub

    Public Function CurveNameForUI() As String
        Return CurveNameForUI(False)
    End Function

    ''' <summary>
    ''' One subset gives its own name. With several, if all names are equal the first is returned.
    ''' At the first adjacent mismatch, "(Multiple)" is returned for a short name and otherwise the
    ''' combined value. For example, A, A, B first differs at i = 1. At least one subset is
    ''' expected, because curveNames(0) is read.
    ''' </summary>
    Public Function CurveNameForUI(ByVal shortName As Boolean) As String
        ' Adapted to double-curve-name-combination
        If (NoSubsets = 1) Then
            Return GetSubset(0).CurveName
        Else
            Dim curveNames = New List(Of String)
            For Each subset As SampleSubSetItem In _subSets
                curveNames.Add(subset.CurveName)
            Next
            For i = 0 To curveNames.Count - 2
                If curveNames(i) <> curveNames(i + 1) Then
                    If shortName Then
                        Return "(Multiple)"
                    Else
                        Return New CurveNameCombination(curveNames).CombinedValue
                    End If
                End If
            Next
            Return curveNames(0)
        End If
    End Function

    ''' <summary>
    ''' Names are returned in subset order, duplicates included.
    ''' </summary>
    Public Function CurveNames() As String()
        Return (From s In Me._subSets Select s.CurveName).ToArray
    End Function


    Friend ReadOnly Property MaxNoInjections() As Integer
        Get
            ' Starts at -1, so an empty set returns -1.
            Dim maxinjections As Integer = -1
            For Each subSet As SampleSubSetItem In _subSets
                maxinjections = System.Math.Max(maxinjections, subSet.MaxNoInjections)
            Next
            Return maxinjections
        End Get
    End Property

    ''' <summary>
    ''' Flattens the subsets (each enumerates KinCurveItem) and keeps included curves in subset
    ''' order.
    ''' </summary>
    Friend Function IncludedCurves() As List(Of KinCurveItem)
        Return _subSets.SelectMany(Function(s) s).Where(Function(c) c.Included).ToList
    End Function

    ''' <summary>
    ''' Compares subsets by position, so equal subsets in a different order count as unequal.
    ''' </summary>
    Friend Function ContainsEqualCurvesAs(ByVal otherCurveSet As CurveSetItem, ByVal onlyIncluded As Boolean) As Boolean
        If _subSets.Count <> otherCurveSet._subSets.Count Then Return False

        For i = 0 To _subSets.Count - 1
            If Not _subSets(i).ContainsEqualCurvesAs(otherCurveSet._subSets(i), onlyIncluded) Then Return False
        Next

        Return True
    End Function

    ''' <summary>
    ''' Duplicates across subsets collapse according to KinCurveItem equality.
    ''' </summary>
    Friend Function CreateCurveHashSet() As HashSet(Of KinCurveItem)
        Return New HashSet(Of KinCurveItem)(_subSets.SelectMany(Function(s) s.CreateCurveHashSet()))
    End Function

    ''' <summary>
    ''' Takes the molecular weight from the first subset only; an empty set returns Nothing.
    ''' </summary>
    Friend Function GetMolecularWeight() As Double?
        If _subSets.Count > 0 Then
            Return _subSets(0).GetMolecularWeight
        End If
        Return Nothing
    End Function

    Friend Function GetAverageCycleNumber() As Integer
        ' Averages the cycle numbers of all curves and rounds halves away from zero, so 2.5
        ' becomes 3; with no curves, Average throws InvalidOperationException.
        Return CInt(System.Math.Round(_subSets.SelectMany(Function(s) s).Average(Function(c) c.CycleNumber), MidpointRounding.AwayFromZero))
    End Function

    Friend Function GetFirstFileNumber() As Integer
        ' Reads FileNumber from the first curve, not from _fileNumber; First throws if there are
        ' no curves.
        Return _subSets.SelectMany(Function(s) s).First.FileNumber
    End Function

    Friend Function GetFirstCurveName() As String
        ' Gives the first subset's name; First throws on an empty set.
        Return _subSets.Select(Function(s) s.CurveName).First
    End Function

#Region "IDisposable Support"

    ' IDisposable support
    Private disposedValue As Boolean = False

    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The subsets are disposed only on the first explicit Dispose; disposedValue is set in
        ' both paths, so repeated calls do nothing.
        If Not Me.disposedValue Then
            If disposing Then
                ' Dispose all subsets
                For Each subset In Me._subSets
                    subset.Dispose()
                Next
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        ' No finalizer is declared here, so this call only skips finalization for derived classes
        ' that may add one.
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
