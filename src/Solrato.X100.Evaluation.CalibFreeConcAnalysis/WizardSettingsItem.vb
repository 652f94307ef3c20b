' Keeps the concentration-analysis wizard's settings in one XML section rooted at WizardSettings,
' plus a few selection values that live only in memory. Properties read and write named child
' nodes of that section, and per-series data sits under CurveSet in sections named SampleSeries
' plus a key. ClearAndReInit builds the default node layout that most other methods read from.
' Open takes the WizardSettings child from a parent section, and Save appends the current section
' to a parent. Clone builds a new item from the section's Clone and copies the in-memory fields
' across.
Imports System.Xml
Imports Solrato.XmlManagement

''' <summary>Class containing the wizard specific data. </summary>

Public Class WizardSettingsItem

    ' Wizard settings
    Private _wizardSettings As New XmlSection("<WizardSettings></WizardSettings>")
    ''' <summary>
    ''' Selected series key, key range and index are plain fields rather than XML nodes, so Save
    ''' never writes them and Open never changes them. Only Clone carries them to another item.
    ''' </summary>
    Private _selectedSampleSeriesKey As String = String.Empty
    Private _selectedSampleSeriesKeyRange As String = String.Empty
    ''' <summary>
    ''' Defaults to 0 until it is set.
    ''' </summary>
    Private _selectedSampleSeriesIndex As Integer
    ''' <summary>
    ''' Open sets this to True. It is otherwise false until a caller sets it.
    ''' </summary>
    Private _SettingsExist As Boolean = False

    ''' <summary>
    ''' Held in memory only. Clone copies it.
    ''' </summary>
    Private _openFromEvalMethod As Boolean

#Region "  Public constants "

    ''' <summary>
    ''' Must match the root element created for _wizardSettings, so that Open finds the section that
    ''' Save appended to the parent.
    ''' </summary>
    Private Const _SECTION_WIZARD_SETTINGS As String = "WizardSettings"
    Private Const _NODE_VERSION As String = "Version"
    Private Const _SECTION_SHOW_BLANK_SUBTRACTED As String = "ShowBlankSubtractedData"
    Private Const _SECTION_USE_REFERENCESUBTRACTED_DATA As String = "ReferenceSubtractedData"
    Private Const _SECTION_CONCENTRATION_DISPLAY_UNIT As String = "ConcentrationDisplayUnit"
    Private Const _SECTION_CUT_SELECTION_TYPE As String = "CutSelectionType"
    Private Const _SECTION_CYCLES_EXPANDED As String = "CyclesExpanded"
    Private Const _SECTION_CURVESET As String = "CurveSet"
    Private Const _SECTION_SAMPLE_SERIES As String = "SampleSeries"
    Private Const _SECTION_FIT_START_X As String = "FitStartX"
    Private Const _SECTION_FIT_END_X As String = "FitEndX"
    Private Const _SECTION_INCLUDED_CYCLES As String = "IncludedCycles"

    Private Const _SECTION_EXCLUDED_BLANKS As String = "ExcludedBlanks"
    Private Const _SECTION_BLANK_CURVE As String = "BlankCurve"

    Private Const _NODE_MODEL_NAME As String = "ModelName"
    Private Const _SECTION_MODEL_PARAMETERS As String = "ModelParameters"
    Private Const _SECTION_CUTS As String = "Cuts"
    Private Const _SECTION_CUT As String = "Cut"
    ''' <summary>
    ''' ClearAndReInit writes this into the Version node. HasModel also accepts version 2, which
    ''' stores the model in a Model subsection.
    ''' </summary>
    Private Const _CURRENT_VERSION As Integer = 1

#End Region

#Region " Internal methods "

    ''' <summary>Internal constructor.</summary>

    Friend Sub New()
    End Sub

#End Region

#Region "  Public propertes  "

    ''' <summary>
    ''' Reads go through GetBoolean on the node. If the update throws XmlManagementException, the
    ''' setter adds an empty node and retries, so settings loaded without this node can still be
    ''' written.
    ''' </summary>
    Friend Property ReferenceSubtractedData() As Boolean
        Get
            Return _wizardSettings.GetBoolean(_SECTION_USE_REFERENCESUBTRACTED_DATA)
        End Get
        Set(ByVal value As Boolean)
            Try
                _wizardSettings.UpdateNodeValue(_SECTION_USE_REFERENCESUBTRACTED_DATA, value.ToString())
            Catch e As XmlManagementException
                _wizardSettings.AddChildNode(_SECTION_USE_REFERENCESUBTRACTED_DATA, "", XmlSectionValueNodeType.NotDefined)
                _wizardSettings.UpdateNodeValue(_SECTION_USE_REFERENCESUBTRACTED_DATA, value.ToString())
            End Try
        End Set
    End Property
    '
    Friend Property ConcentrationDisplayUnit() As String
        Get
            ' GetString may return Nothing, so the value is turned into an empty string before its
            ' length is checked.
            Dim unit As String = _wizardSettings.GetString(_SECTION_CONCENTRATION_DISPLAY_UNIT)
            If unit Is Nothing Then
                unit = ""
            End If
            ' An empty unit, as ClearAndReInit leaves it, falls back to the UNIT_CONCENTRATION
            ' resource. Any other stored text is returned unchanged.
            Return CStr(IIf(unit.Length = 0, My.Resources.UNIT_CONCENTRATION, unit))
        End Get
        Set(ByVal value As String)
            Try
                _wizardSettings.UpdateNodeValue(_SECTION_CONCENTRATION_DISPLAY_UNIT, value)
            Catch e As XmlManagementException
                _wizardSettings.AddChildNode(_SECTION_CONCENTRATION_DISPLAY_UNIT, "", XmlSectionValueNodeType.NotDefined)
                _wizardSettings.UpdateNodeValue(_SECTION_CONCENTRATION_DISPLAY_UNIT, value)
            End Try
        End Set
    End Property
    '
    Friend Property ShowBlankSubtractedData() As Boolean
        Get
            Return _wizardSettings.GetBoolean(_SECTION_SHOW_BLANK_SUBTRACTED)
        End Get
        Set(ByVal value As Boolean)
            ' This setter has no add-and-retry step like its neighbours, so it relies on the node
            ' that ClearAndReInit creates.
            _wizardSettings.UpdateNodeValue(_SECTION_SHOW_BLANK_SUBTRACTED, value.ToString())
        End Set
    End Property
    '
    Friend Property CyclesExpanded() As Boolean
        Get
            Return _wizardSettings.GetBoolean(_SECTION_CYCLES_EXPANDED)
        End Get
        Set(ByVal value As Boolean)
            Try
                _wizardSettings.UpdateNodeValue(_SECTION_CYCLES_EXPANDED, value.ToString())
            Catch e As XmlManagementException
                _wizardSettings.AddChildNode(_SECTION_CYCLES_EXPANDED, "", XmlSectionValueNodeType.NotDefined)
                _wizardSettings.UpdateNodeValue(_SECTION_CYCLES_EXPANDED, value.ToString())
            End Try
        End Set
    End Property
    '
    Friend Property CutSelection() As EnumsAndHelp.CutSelectionType
        Get
            ' The selection is stored as the integer text of the enum value. ClearAndReInit stores
            ' "-1".
            Return CType(CInt(_wizardSettings.GetString(_SECTION_CUT_SELECTION_TYPE)), EnumsAndHelp.CutSelectionType)
        End Get
        Set(ByVal value As EnumsAndHelp.CutSelectionType)
            _wizardSettings.UpdateNodeValue(_SECTION_CUT_SELECTION_TYPE, CInt(value))
        End Set
    End Property
    '
    Friend ReadOnly Property HasRange() As Boolean
        Get
            ' Any stored type other than -1 counts as a range. On a freshly initialised item this
            ' is False, because ClearAndReInit writes -1.
            Return (CInt(_wizardSettings.GetString(_SECTION_CUT_SELECTION_TYPE)) <> -1)
        End Get
    End Property
    '
    Friend Property SelectedSampleSeriesIndex() As Integer
        Get
            Return _selectedSampleSeriesIndex
        End Get
        Set(ByVal value As Integer)
            _selectedSampleSeriesIndex = value
        End Set
    End Property
    '
    Friend Property SelectedSampleSeriesKey() As String
        Get
            Return _selectedSampleSeriesKey
        End Get
        Set(ByVal value As String)
            _selectedSampleSeriesKey = value
        End Set
    End Property
    '
    Friend Property SelectedSampleSeriesKeyRange() As String
        Get
            Return _selectedSampleSeriesKeyRange
        End Get
        Set(ByVal value As String)
            _selectedSampleSeriesKeyRange = value
        End Set
    End Property
    '
    Friend ReadOnly Property Version() As Integer
        Get
            ' Read from the Version node; ClearAndReInit sets it to _CURRENT_VERSION.
            Return _wizardSettings.GetInteger(_NODE_VERSION)
        End Get
    End Property
    '
    Friend ReadOnly Property HasModel() As Boolean
        Get
            ' A version 1 layout has a model when the ModelName node is non-empty, and a version 2
            ' layout when a Model subsection exists. Any other version, such as 0 when no version
            ' was read, reports no model.
            Select Case Version
                Case 1
                    Return (_wizardSettings.GetString(_NODE_MODEL_NAME) <> "")
                Case 2
                    Return (Not _wizardSettings.GetSection("Model") Is Nothing)
                Case Else
                    Return False
            End Select
        End Get
    End Property
    '
    Friend Property SettingsExist() As Boolean
        Get
            Return _SettingsExist
        End Get
        Set(ByVal value As Boolean)
            _SettingsExist = value
        End Set
    End Property
    '
    Friend Property OpenFromEvalMethod() As Boolean
        Get
            Return _openFromEvalMethod
        End Get
        Set(ByVal value As Boolean)
            _openFromEvalMethod = value
        End Set
    End Property

#End Region

#Region " Friend methods "

    ''' <summary>
    ''' Empties the section and then re-adds every default node in a fixed layout. Methods that use
    ''' GetSection on ExcludedBlanks, Cuts or CurveSet call into the result without a null check, so
    ''' a new item needs this call or Open first.
    ''' </summary>
    Friend Sub ClearAndReInit()
        _wizardSettings.RemoveAll("")
        ' Version
        _wizardSettings.AddChildNode(_NODE_VERSION, _CURRENT_VERSION)
        ' Show blank subtracted data
        _wizardSettings.AddChildNode(_SECTION_SHOW_BLANK_SUBTRACTED, "", XmlSectionValueNodeType.NotDefined)
        ' Cycles expanded
        _wizardSettings.AddChildNode(_SECTION_CYCLES_EXPANDED, "", XmlSectionValueNodeType.NotDefined)
        ' Use reference subtracted data option
        _wizardSettings.AddChildNode(_SECTION_USE_REFERENCESUBTRACTED_DATA, "", XmlSectionValueNodeType.NotDefined)
        ' Concentration display unit
        _wizardSettings.AddChildNode(_SECTION_CONCENTRATION_DISPLAY_UNIT, "", XmlSectionValueNodeType.NotDefined)
        ' Cut-off sample series range selection
        _wizardSettings.AddChildNode(_SECTION_CUT_SELECTION_TYPE, "-1", XmlSectionValueNodeType.NotDefined)
        'curve set
        _wizardSettings.AddChildNode(_SECTION_CURVESET, "", XmlSectionValueNodeType.NotDefined)
        'model name
        _wizardSettings.AddChildNode(_NODE_MODEL_NAME, "", XmlSectionValueNodeType.NotDefined)
        ' blank curve names
        _wizardSettings.AddChildNode(_SECTION_EXCLUDED_BLANKS, "", XmlSectionValueNodeType.NotDefined)
        ' Cut-Off sample series
        _wizardSettings.AddChildNode(_SECTION_CUTS, "", XmlSectionValueNodeType.NotDefined)
    End Sub
    '
    Friend Sub Open(ByVal section As XmlSection)
        ' Replaces the whole section with the parent's WizardSettings child and marks the settings
        ' as existing. The in-memory selection fields keep their values.
        _wizardSettings = section.GetSection(_SECTION_WIZARD_SETTINGS)
        _SettingsExist = True
    End Sub
    '
    Friend Sub Save(ByVal section As XmlSection)
        ' Appends this item's section to the given parent, producing the child that Open later
        ' looks up by name.
        section.AddChildSection(_wizardSettings)
    End Sub
    '
    Friend Function Clone() As WizardSettingsItem
        ' Builds a new item from the section's Clone and copies each in-memory field: the flags,
        ' the index, the key and the key range.
        Dim newItem As New WizardSettingsItem
        newItem._wizardSettings = _wizardSettings.Clone()
        newItem.SettingsExist = Me.SettingsExist
        newItem._openFromEvalMethod = _openFromEvalMethod
        newItem.SelectedSampleSeriesIndex = SelectedSampleSeriesIndex
        newItem.SelectedSampleSeriesKey = SelectedSampleSeriesKey
        newItem.SelectedSampleSeriesKeyRange = SelectedSampleSeriesKeyRange
        Return newItem
    End Function
    '
    Friend Sub ClearSampleSeries()
        ' Removes every SampleSeries section under CurveSet, which clears fit ranges and included
        ' cycles for all keys.
        _wizardSettings.GetSection(_SECTION_CURVESET).RemoveAll("")
    End Sub

    Private Sub CreateSeriesSection(ByVal key As String)
        ' The key becomes part of an element name, so key "A1" gives an element called
        ' SampleSeriesA1 at the path CurveSet/SampleSeriesA1.
        Dim subsetSectionName As String = _SECTION_SAMPLE_SERIES + key
        Dim subsetSection As New XmlSection("<" + subsetSectionName + "></" + subsetSectionName + ">")
        ' blank value null
        subsetSection.AddChildNode(_SECTION_FIT_START_X, "", XmlSectionValueNodeType.NotDefined)
        ' blank value null
        subsetSection.AddChildNode(_SECTION_FIT_END_X, "", XmlSectionValueNodeType.NotDefined)

        subsetSection.AddChildNode(_SECTION_INCLUDED_CYCLES, "", XmlSectionValueNodeType.NotDefined)
        ' Each new series section starts with empty FitStartX, FitEndX and IncludedCycles nodes
        ' and is placed under CurveSet.
        _wizardSettings.AddChildSection(_SECTION_CURVESET, subsetSection)
    End Sub

    ''' <summary>
    ''' Replaces the excluded-blank list completely: existing BlankCurve nodes are removed before
    ''' the new list is written.
    ''' </summary>
    Friend Sub SetExcludedBlankCycles(ByVal blankCurveList As List(Of ConcCurveItem))
        Dim blankSection As XmlSection


        'we first delete the blank curves
        blankSection = _wizardSettings.GetSection(_SECTION_EXCLUDED_BLANKS)
        'removes all nodes of the excluded blanks section
        blankSection.RemoveAll("")

        For Each blanCurveItem As ConcCurveItem In blankCurveList


            'name structure is  filenumber:cyclenumber:CurveName like 39:1:v  
            Dim blankCurveName As String = blanCurveItem.FileNumber & ":" & blanCurveItem.CycleNumber & ":" & blanCurveItem.CurveName
            ' Each curve becomes its own BlankCurve node in list order. Duplicate names are
            ' written as they come.
            blankSection.AddChildNode(_SECTION_BLANK_CURVE, blankCurveName, XmlSectionValueNodeType.NotDefined)
        Next

    End Sub

    ''' <summary>
    ''' Appends the text of each child node, in document order, to the caller's list. The list must
    ''' already exist and is not cleared first. If the section is missing, nothing is added.
    ''' </summary>
    Friend Sub GetExcludedBlankCycles(ByRef blankCurveList As ArrayList)
        Dim blankSection As XmlSection
        blankSection = _wizardSettings.GetSection(_SECTION_EXCLUDED_BLANKS)
        If Not IsNothing(blankSection) Then
            Dim nodeListCurvesInSubset As XmlNodeList = blankSection.GetChildNodes
            For Each xmlNode As XmlNode In nodeListCurvesInSubset
                blankCurveList.Add(xmlNode.InnerText)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Looks up the series section using the key exactly as given.
    ''' </summary>
    Friend Function DoSubsetSectionExist(ByVal key As String) As Boolean
        If (_wizardSettings.GetSection("CurveSet/SampleSeries" + key) Is Nothing) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Creates the series section on demand, then stores the cycles as colon-joined text. For
    ''' example, 3, 5 and 7 build "3:5:7:", and trimming the trailing colon gives "3:5:7". An empty
    ''' list stores "".
    ''' </summary>
    Friend Sub SetIncludedCycles(ByVal key As String, ByVal cycleNumberList As ArrayList)
        Dim valueStr As String = String.Empty
        If (Me.DoSubsetSectionExist(key) = False) Then
            'creates the sample series section for the given key
            Me.CreateSeriesSection(key)
        End If
        For Each cycleNumber As Integer In cycleNumberList
            valueStr += cycleNumber.ToString() + ":"
        Next
        If (valueStr.Length > 0) Then
            valueStr = valueStr.TrimEnd(":"c)
        End If
        _wizardSettings.UpdateNodeValue("CurveSet/SampleSeries" + key + "/IncludedCycles", valueStr)
    End Sub

    ''' <summary>
    ''' Returns False when the IncludedCycles node is missing or blank, and True after parsing. A
    ''' missing node returns before the list is created, so a Nothing list passed in stays Nothing.
    ''' </summary>
    Friend Function GetIncludedCycles(ByVal key As String, ByRef cycleNumberList As ArrayList) As Boolean
        Dim valueStr As String = String.Empty

        If (_wizardSettings.GetSection("CurveSet/SampleSeries" + key + "/IncludedCycles") Is Nothing) Then
            ' node IncludedCycles does not exist so return that no included Cycles section exists for that key
            Return False
        End If

        If IsNothing(cycleNumberList) Then
            ' The list is ByRef, so the caller receives the newly created list.
            cycleNumberList = New ArrayList()
        End If

        valueStr = _wizardSettings.GetString("CurveSet/SampleSeries" + key + "/IncludedCycles")
        If (valueStr.Trim().Length = 0) Then
            Return False
        End If
        ' Reverses SetIncludedCycles: "3:5:7" appends 3, 5 and 7 to whatever the list already
        ' holds.
        Dim cycleAsString() As String = valueStr.Split(":"c)
        For Each cycleString As String In cycleAsString
            cycleNumberList.Add(CInt(cycleString))
        Next
        Return True
    End Function

    Friend Function SampleSeriesExist(ByVal key As String) As Boolean
        ' Strips "=", "-" and ":" before the lookup, so "A=1-2" is looked up as SampleSeriesA12.
        ' DoSubsetSectionExist does not strip them, so the two give the same answer only for keys
        ' without those characters.
        key = key.Replace("=", "").Replace("-", "").Replace(":", "")
        If IsNothing(_wizardSettings.GetSection("CurveSet/SampleSeries" + key)) Then
            Return False
        Else
            Return True
        End If
    End Function

    Friend Sub SetModel(ByVal modelSection As XmlSection)
        ' Passes the model section to UpdateChildSection on the wizard section.
        _wizardSettings.UpdateChildSection(modelSection)
    End Sub

    ''' <summary>
    ''' Reads Cut0, Cut1 and so on until the first missing index. If Cut0 and Cut1 exist and Cut2
    ''' does not, it returns two strings. If Cut0 is absent, it returns Nothing rather than an empty
    ''' array, and any entry after a gap is never read.
    ''' </summary>
    Friend Function GetCuts() As String()
        Dim cuts() As String = Nothing
        Dim cutsSection As XmlSection = _wizardSettings.GetSection(_SECTION_CUTS)
        Dim i As Integer = 0
        Do
            If cutsSection.GetNode(_SECTION_CUT & i.ToString) Is Nothing Then
                Exit Do
            Else
                If cuts Is Nothing Then
                    ReDim cuts(0)
                Else
                    ' Grows the array by one element each time a node is found, keeping the
                    ' earlier entries.
                    ReDim Preserve cuts(cuts.Length)
                End If
                cuts(cuts.Length - 1) = cutsSection.GetString(_SECTION_CUT & i.ToString)
            End If
            i = i + 1
        Loop
        Return cuts
    End Function

    ''' <summary>
    ''' Rewrites the section as Cut0 to CutN-1 so GetCuts reads the values back in the same order.
    ''' An empty array leaves the section empty, and GetCuts then returns Nothing.
    ''' </summary>
    Friend Sub SetCuts(ByVal cuts() As String)
        Dim cutsSection As XmlSection = _wizardSettings.GetSection(_SECTION_CUTS)
        cutsSection.RemoveAll("")
        For i As Integer = 0 To cuts.Length - 1
            cutsSection.AddChildNode(_SECTION_CUT & i.ToString, cuts(i), XmlSectionValueNodeType.NotDefined)
        Next
    End Sub

#End Region

#Region "  Overloaded Methods "

    Public Overrides Function ToString() As String
        ' Returns the text form of the settings section.
        Return _wizardSettings.ToString()
    End Function
    '
    Public Overloads Function Equals(ByVal obj As Object) As Boolean
        ' Compares only the XML sections, so in-memory selections and flags do not affect
        ' equality. Any object that is not a WizardSettingsItem falls through to the function's
        ' default return of False.
        If TypeOf obj Is WizardSettingsItem Then
            Dim wizardSettings As WizardSettingsItem = CType(obj, WizardSettingsItem)
            Return _wizardSettings.Equals(wizardSettings._wizardSettings)
        End If
    End Function

#End Region

End Class
