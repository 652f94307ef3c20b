Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.XmlManagement
Imports Solrato.ExceptionManagement

''' <summary>
''' Stores calibration related data used in concentration 
''' analysis.
''' </summary>
''' <remarks>
''' Used to transfer data between CA page and the calculations
''' and results.
''' </remarks>
Public Class CalibrationData
  Implements ICloneable

#Region " Constants "

  ''' <summary>
  ''' Section tag in .bia file for concentration analysis specific data.
  ''' </summary>
  Const CONCENTRATION_ANALYSIS_XML_SECTION As String = "ConcentrationAnalysisDefinition"

  ''' <summary>
  ''' Defines the name of the name node within the concentration analysis definitions
  ''' </summary>
  Const EVAL_ITEM_NAME_XML_NODE As String = "Name"

  ''' <summary>
  ''' Defines the name of the type node within the concentration analysis definitions
  ''' </summary>
  Const RESPONSE_TYPE_XML_NODE As String = "ResponseType"

  ''' <summary>
  ''' Defines the name of the flow cell node within the concentration analysis definitions
  ''' </summary>
  Const FLOW_CELL_XML_NODE As String = "FlowCell"

  ''' <summary>
  ''' Defines the name of the fitting function node within the concentration analysis definitions
  ''' </summary>
  Const FITTING_FUNCTION_XML_NODE As String = "FittingFunction"

  ''' <summary>
  ''' Defines the name of the reportpoint node within the concentration analysis definitions
  ''' </summary>
  Const REPORT_POINT_XML_NODE As String = "ReportPoint"

  ''' <summary>
  ''' Defines the name of the excluded curve section within the concentration analysis definitions
  ''' </summary>
  Const EXCLUDED_CURVE_XML_SECTION As String = "ExcludedCurves"

  ''' <summary>
  ''' Defines the name of the curve node within the concentration analysis definitions
  ''' </summary>
  Const CURVE_NUMBER_XML_NODE As String = "CurveNumber"

  ''' <summary>
  ''' Defines the name of the curve type node within the concentration analysis definitions
  ''' </summary>
  Const CURVE_TYPE_XML_NODE As String = "CurvType"

  ''' <summary>
  ''' Defines the name of the curve index node within the concentration analysis definitions
  ''' </summary>
  Const CURVE_INDEX_XML_NODE As String = "CurveIndex"

  ''' <summary>
  ''' Defines the name of the included points section within the concentration analysis definitions
  ''' </summary>
  Const POINTS_XML_SECTION As String = "IncludedPoints"

  ''' <summary>
  ''' Defines the name of the excluded points section within the concentration analysis definitions
  ''' </summary>
  Const EXCLUDED_POINTS_XML_SECTION As String = "ExcludedPoints"

  ''' <summary>
  ''' Defines the name of the item node within the concentration analysis definitions
  ''' </summary>
  Const FILE_AND_CYCLE_NUMBER_XML_NODE As String = "FileAndCycleNumber"

  ''' <summary>
  ''' Place holder shown in report point field.
  ''' </summary>
  ''' <remarks>
  ''' Actual value is replaced when shown.
  ''' </remarks>
  Friend Const REPORT_POINT As String = "<REPORT_POINT>"

  Friend Const _ERROR_MESSAGE_CURVE_TYPE_MISSING As String = _
  "The specified curve type does not exist." & vbCrLf

  Friend Const _ERROR_MESSAGE_NOT_ENOUGH_CALIB_POINTS As String = _
    "The required number of calibration points does not exist." & vbCrLf

  ''' <summary>
  ''' VerifySettings replaces REPORT_POINT in this text with the actual report point name.
  ''' </summary>
  Friend Const _ERROR_MESSAGE_RPT_MISSING As String = _
  "The report point '" & REPORT_POINT & "' does not exist." & vbCrLf

#End Region

#Region " Member variables "

  ''' <summary>
  ''' CalibrationItemCollection
  ''' key for the hashtable is the CalibrationCurveNumber (int), 
  ''' value for the hashtable is the CalibrationCurveItem 
  ''' </summary>
  Private _calibrationGroupCollection As New Hashtable

  ''' <summary>
  ''' SampleItemCollection
  ''' key for the hashtable is the SampleCurveNumber (int), 
  ''' value for the hashtable is the CalibrationCurveItem 
  ''' </summary>
  Private _sampleGroupCollection As New Hashtable

  ''' <summary>
  ''' ControlSampleCollection
  ''' key for the hashtable is the ControlGroupNumber (int), 
  ''' value for the hashtable is the CalibrationCurveItem 
  ''' </summary>
  Private _controlSampleGroupCollection As New Hashtable

  ''' <summary>
  ''' Read and written by both CalibResponseType and ResponseType.
  ''' </summary>
  Private _responseType As String

  Private _flowCell As String

  Private _selectedCurveType As CurveType

  ''' <summary>
  ''' Has no property. It is set when LoadSettings reads a template or Clone copies it, and VerifySettings uses
  ''' it to find the flow cell.
  ''' </summary>
  Private _selectedCurveIndex As Integer

  Private _fittingFunction As String

  Private _reportPoint As String

  Private _concentrationUnit As String

  Private _numberOfCyclesInTheFile As Integer

#End Region

#Region " Constructors "

  ''' <summary>
  ''' Fields not passed in keep their defaults: curve type is the default CurveType value and
  ''' curve index is 0 until set.
  ''' </summary>
  Public Sub New(ByVal responseType As String, ByVal flowCell As String, ByVal reportPoint As String, _
      Optional ByVal fittingFunction As String = "")

      _responseType = responseType
      _flowCell = flowCell
      _fittingFunction = fittingFunction
      _reportPoint = reportPoint
  End Sub

  ''' <summary>
  ''' Used by Clone, which fills the fields afterwards.
  ''' </summary>
  Public Sub New()
  End Sub

#End Region

#Region " Properties "

  Public Property SelectedCurveType() As CurveType
      Get
          Return _selectedCurveType
      End Get
      Set(ByVal value As CurveType)
          _selectedCurveType = value
      End Set
  End Property


  Public Property NumberOfCyclesInTheFile() As Integer
      Get
          Return _numberOfCyclesInTheFile
      End Get
      Set(ByVal value As Integer)
          _numberOfCyclesInTheFile = value
      End Set
  End Property

  Public Property ConcentrationUnit() As String
      Get
          Return _concentrationUnit
      End Get
      Set(ByVal value As String)
          _concentrationUnit = value
      End Set
  End Property

  Public Property CalibResponseType() As String
      Get
          Return _responseType
      End Get
      Set(ByVal value As String)
          _responseType = value
      End Set
  End Property

  Public Property FlowCell() As String
      Get
          Return _flowCell
      End Get
      Set(ByVal value As String)
          _flowCell = value
      End Set
  End Property

  Public Property FittingFunction() As String
      Get
          Return _fittingFunction
      End Get
      Set(ByVal value As String)
          _fittingFunction = value
      End Set
  End Property

  Public Property ReportPoint() As String
      Get
          Return _reportPoint
      End Get
      Set(ByVal value As String)
          _reportPoint = value
      End Set
  End Property


  Public Property ResponseType() As String
      Get
          Return _responseType
      End Get
      Set(ByVal value As String)
          _responseType = value
      End Set
  End Property

  ''' <summary>
  '''  CalibrationItemCollection property
  ''' key for the hashtable is the CalibrationCurveNumber (int), 
  ''' value for the hashtable is the CalibrationCurveItem 
  ''' </summary>
  Public Property CalibrationGroupCollection() As Hashtable
    Get
      ' Returns the live table, so a caller's changes change this object. The setter replaces
      ' the table that SaveSettings, LoadSettings and Clone read.
      Return _calibrationGroupCollection
    End Get
    Set(ByVal Value As Hashtable)
      _calibrationGroupCollection = Value
    End Set
  End Property

  ''' <summary>
  '''  ControlSampleCollection property
  ''' key for the hashtable is the ControlGroupNumber (int), 
  ''' value for the hashtable is the CalibrationCurveItem 
  ''' </summary>
  Public Property ControlSampleGroupCollection() As Hashtable
    Get
      Return _controlSampleGroupCollection
    End Get
    Set(ByVal Value As Hashtable)
      _controlSampleGroupCollection = Value
    End Set
  End Property

  ''' <summary>
  '''  SampleItemCollection property
  ''' key for the hashtable is the SampleGroupNumber (int), 
  ''' value for the hashtable is the CalibrationCurveItem 
  ''' </summary>
  Public Property SampleGroupCollection() As Hashtable
    Get
      Return _sampleGroupCollection
    End Get
    Set(ByVal Value As Hashtable)
      _sampleGroupCollection = Value
    End Set
  End Property

#End Region

#Region " Public methods "
  ''' <summary>
  ''' Add a calibration curve in the calibration collection
  ''' </summary>
  ''' <param name="theCalibrationCurveNumber">
  ''' key for the hashtable is the calibrationCurenumber(int), 
  ''' </param>
  Public Sub AddCalibrationCurve( _
      ByVal theCalibrationCurveNumber As Integer, _
      ByVal theCalibrationItemCollection As CalibrationCurveItem)

    ' Hashtable.Add throws ArgumentException when the number is already a key, so an existing
    ' group is never replaced.
    Me._calibrationGroupCollection.Add(theCalibrationCurveNumber, theCalibrationItemCollection)

  End Sub

  ''' <summary>
  ''' Add a sample curve in the sample collection
  ''' </summary>
  ''' <param name="thesampleGroupNumber">
  ''' key for the hashtable is the theSampleGroupNumber(int), 
  ''' </param>
  Public Sub AddSampleCollection( _
      ByVal thesampleGroupNumber As Integer, _
      ByVal theCalibrationItemCollection As CalibrationCurveItem)

    ' As in AddCalibrationCurve, a group number already present throws ArgumentException.
    Me._sampleGroupCollection.Add(thesampleGroupNumber, theCalibrationItemCollection)

  End Sub

  ''' <summary>
  ''' Add a control sample curve in the control sample collection
  ''' </summary>
  ''' <param name="theControlsampleGroupNumber">
  ''' key for the hashtable is the theControlsampleGroupNumber(int), 
  ''' </param>
  Public Sub AddControlSampleCollection( _
      ByVal theControlsampleGroupNumber As Integer, _
      ByVal theCalibrationItemCollection As CalibrationCurveItem)

    ' As in AddCalibrationCurve, a group number already present throws ArgumentException.
    Me._controlSampleGroupCollection.Add(theControlsampleGroupNumber, theCalibrationItemCollection)

  End Sub

  ''' <summary>
  ''' Verifies settings in undocked concentration analysis item against the reader.
  ''' </summary>
  ''' <param name="defaultTemplate">True if called for default template false otherwise.</param>
  ''' <param name="name">Analysis name.</param>
  ''' <param name="concentrationAnalysisInstance">The concentration analysis to verify</param>
  ''' <param name="message">Information about the results.</param>
  ''' <remarks>
  '''  If the curve type, the calibration points or the report point is missing
  '''  it is added to message. <br/>
  '''  Flow cell is changed to match settings with data settings in CA. This settings is not possible to verfy in undocked item.
  ''' </remarks>
  Friend Function VerifySettings(ByVal defaultTemplate As Boolean, _
                              ByVal name As String, _
                              ByVal concentrationAnalysisInstance As ConcentrationAnalysis, _
                              ByRef message As String) As Boolean

    ' Returns True when a problem is found, with its text in message. Returns False when the
    ' flow cell and report point match the data, and message is left unchanged.
    Dim ds As New DataSelection

    ' First find the flow cell
    Dim curveName As String = ""
    ds.AddCurve(_flowCell)
    Dim flowcells As ArrayList
    flowcells = New ArrayList(concentrationAnalysisInstance.DataReader.CurveNames(ds))
    ' An empty result means the stored flow cell name does not exist in the loaded data. The
    ' flow cell is then found again from the selected curve type and curve index.
    If flowcells.Count < 1 Then
      ' Find the flow cell
      ds.Clear()
      ds.AddCurveType(_selectedCurveType)

      If Not concentrationAnalysisInstance.DataReader.GetCurveName(_selectedCurveType, _
                                                                   _selectedCurveIndex, curveName) Then
        message = _ERROR_MESSAGE_CURVE_TYPE_MISSING
        Return True
      End If
      ' Verification changes this object. The found name replaces the stored flow cell, and a
      ' later SaveSettings writes the found name.
      _flowCell = curveName
    End If

    ' Must run after the flow cell has been resolved above, because report points are looked up
    ' for _flowCell.
    Dim rptPoints As ArrayList = concentrationAnalysisInstance.GetReportPointNames(_flowCell)

    If rptPoints.Count < 1 Then
      ' No calibration points exists
      message = _ERROR_MESSAGE_NOT_ENOUGH_CALIB_POINTS
      Return True
    ElseIf Not rptPoints.Contains(_reportPoint) Then
      ' Example: a report point named "R1" gives "The report point 'R1' does not exist."
      ' followed by a line break.
      message = _ERROR_MESSAGE_RPT_MISSING.Replace(REPORT_POINT, _reportPoint)
      Return True
    End If
    Return False
  End Function

  ''' <summary>
  ''' Save data for undocked concentration analysis item.
  ''' </summary>
  ''' <param name="name">Analysis name.</param>
  ''' <param name="reader">The data reader.</param>
  ''' <param name="isTemplate">True if data is used for template false otherwise.</param>
  ''' <remarks>
  ''' Also used for default template and calibration template.
  ''' </remarks>
  Friend Sub SaveSettings(ByRef section As XmlSection, _
                      ByVal name As String, _
                      ByVal reader As DataReader, _
                      ByVal isTemplate As Boolean)

    Dim caSection As XmlSection ' ConcentrationAnalysisDefinition section
    Try
      Dim calibGroupCollection As Hashtable = _calibrationGroupCollection
      Dim calibControlSampleGroupCollection As Hashtable = _controlSampleGroupCollection
      Dim calibSampleGroupCollection As Hashtable = _sampleGroupCollection
      Dim calibrationCurveItm As CalibrationCurveItem
      Dim calibrationItemSet As ArrayList = New ArrayList

      'Save ConcentrationAnalysisData
      caSection = New XmlSection( _
          "<" & CONCENTRATION_ANALYSIS_XML_SECTION & ">" & _
          "</" & CONCENTRATION_ANALYSIS_XML_SECTION & ">")

      caSection.AddChildNode(EVAL_ITEM_NAME_XML_NODE, name, XmlSectionValueNodeType.String)
      caSection.AddChildNode(FLOW_CELL_XML_NODE, _flowCell, XmlSectionValueNodeType.String)
      caSection.AddChildNode(REPORT_POINT_XML_NODE, _reportPoint, XmlSectionValueNodeType.String)
      caSection.AddChildNode(RESPONSE_TYPE_XML_NODE, CType(CalibResponseType, String), XmlSectionValueNodeType.String)
      caSection.AddChildNode(FITTING_FUNCTION_XML_NODE, _fittingFunction, XmlSectionValueNodeType.String)

      Dim flowCellCurveType As CurveType
      Dim curveIndex As Integer
      ' A template also stores the flow cell's curve type and index, which LoadSettings reads
      ' back when opening from a template. The type is written by its enum name and read with
      ' Enum.Parse, so renaming a CurveType member makes existing templates fail to load.
      If isTemplate Then
        reader.GetCurveTypeAndIndex(_flowCell, flowCellCurveType, curveIndex)
        caSection.AddChildNode(CURVE_TYPE_XML_NODE, flowCellCurveType.ToString(), XmlSectionValueNodeType.String)
        caSection.AddChildNode(CURVE_INDEX_XML_NODE, curveIndex)
      End If

      ' Included points, excluded curves and excluded points are written only for a non-template
      ' save. LoadSettings reads them only when not opened from a template, so the two
      ' conditions must stay in step.
      If Not isTemplate Then
        ' Save included and excluded curves. When templates are saved they always 
        ' uses all the curves and there is nothing to write.

        'Save each curve and Excluded information for each curve
        Dim pointsSection As New XmlSection("<" & POINTS_XML_SECTION & "></" & POINTS_XML_SECTION & ">")
        ' The included points section lists the point key of every calibration, sample and
        ' control group, whether or not the point is excluded. Exclusions go in their own
        ' sections. Hashtable key order is unspecified, so the order of the nodes carries no
        ' meaning.
        For Each calibrationGroupNumber As Integer In calibGroupCollection.Keys
          Dim fileNumberPlusCycleNumber As String
          calibrationCurveItm = TryCast(calibGroupCollection.Item(calibrationGroupNumber), CalibrationCurveItem)

          calibrationItemSet = calibrationCurveItm.CalibrationItemSet.Keys
          For Each fileNumberPlusCycleNumber In calibrationItemSet
            Dim calibItem As CalibrationItem
            calibItem = _
                TryCast(calibrationCurveItm.CalibrationItemSet.Item( _
                    fileNumberPlusCycleNumber), CalibrationItem)
            pointsSection.AddChildNode( _
                  FILE_AND_CYCLE_NUMBER_XML_NODE, fileNumberPlusCycleNumber, XmlSectionValueNodeType.String)
          Next

        Next

        For Each calibrationGroupNumber As Integer In calibSampleGroupCollection.Keys
          Dim fileNumberPlusCycleNumber As String
          calibrationCurveItm = TryCast(calibSampleGroupCollection.Item(calibrationGroupNumber), CalibrationCurveItem)
          calibrationItemSet = calibrationCurveItm.CalibrationItemSet.Keys
          For Each fileNumberPlusCycleNumber In calibrationItemSet

            Dim calibItem As CalibrationItem
            calibItem = TryCast(calibrationCurveItm.CalibrationItemSet.Item(fileNumberPlusCycleNumber), CalibrationItem)

            pointsSection.AddChildNode(FILE_AND_CYCLE_NUMBER_XML_NODE, fileNumberPlusCycleNumber, XmlSectionValueNodeType.String)

          Next
        Next


        For Each calibrationGroupNumber As Integer In calibControlSampleGroupCollection.Keys
          Dim fileNumberPlusCycleNumber As String
          calibrationCurveItm = TryCast(calibControlSampleGroupCollection.Item(calibrationGroupNumber), CalibrationCurveItem)
          calibrationItemSet = calibrationCurveItm.CalibrationItemSet.Keys
          For Each fileNumberPlusCycleNumber In calibrationItemSet

            Dim calibItem As CalibrationItem
            calibItem = TryCast(calibrationCurveItm.CalibrationItemSet.Item(fileNumberPlusCycleNumber), CalibrationItem)

            pointsSection.AddChildNode(FILE_AND_CYCLE_NUMBER_XML_NODE, fileNumberPlusCycleNumber, XmlSectionValueNodeType.String)

          Next
        Next

        Dim ExcludedCurvesSection As New XmlSection("<" & EXCLUDED_CURVE_XML_SECTION & "></" & EXCLUDED_CURVE_XML_SECTION & ">")
        ' Only calibration groups are written as excluded curves, and LoadSettings looks these
        ' numbers up in the calibration collection only.
        For Each calibrationGroupNumber As Integer In calibGroupCollection.Keys
          calibrationCurveItm = TryCast(calibGroupCollection.Item(calibrationGroupNumber), CalibrationCurveItem)
          If calibrationCurveItm.Included = False Then
            ExcludedCurvesSection.AddChildNode(CURVE_NUMBER_XML_NODE, calibrationGroupNumber.ToString(), XmlSectionValueNodeType.String)
          End If
        Next

        Dim ExcludedPointsSection As New XmlSection("<" & EXCLUDED_POINTS_XML_SECTION & "></" & EXCLUDED_POINTS_XML_SECTION & ">")

        ' Excluded points come from all three kinds of groups. LoadSettings clears Included for
        ' a matching key in every group of all three collections.
        For Each calibrationGroupNumber As Integer In calibGroupCollection.Keys
          calibrationCurveItm = TryCast(calibGroupCollection.Item(calibrationGroupNumber), CalibrationCurveItem)
          calibrationItemSet = calibrationCurveItm.CalibrationItemSet.Keys

          For Each fileNumberPlusCycleNumber As String In calibrationItemSet
            Dim calibItem As CalibrationItem
            calibItem = TryCast(calibrationCurveItm.CalibrationItemSet.Item(fileNumberPlusCycleNumber), CalibrationItem)

            If calibItem.Included = False Then
              ExcludedPointsSection.AddChildNode(FILE_AND_CYCLE_NUMBER_XML_NODE, fileNumberPlusCycleNumber, XmlSectionValueNodeType.String)
            End If
          Next
        Next

        For Each calibrationGroupNumber As Integer In calibSampleGroupCollection.Keys
          calibrationCurveItm = TryCast(calibSampleGroupCollection.Item(calibrationGroupNumber), CalibrationCurveItem)
          calibrationItemSet = calibrationCurveItm.CalibrationItemSet.Keys

          For Each fileNumberPlusCycleNumber As String In calibrationItemSet
            Dim calibItem As CalibrationItem
            calibItem = TryCast(calibrationCurveItm.CalibrationItemSet.Item(fileNumberPlusCycleNumber), CalibrationItem)

            If calibItem.Included = False Then
              ExcludedPointsSection.AddChildNode(FILE_AND_CYCLE_NUMBER_XML_NODE, fileNumberPlusCycleNumber, XmlSectionValueNodeType.String)
            End If
          Next
        Next

        For Each calibrationGroupNumber As Integer In calibControlSampleGroupCollection.Keys
          calibrationCurveItm = TryCast(calibControlSampleGroupCollection.Item(calibrationGroupNumber), CalibrationCurveItem)
          calibrationItemSet = calibrationCurveItm.CalibrationItemSet.Keys

          For Each fileNumberPlusCycleNumber As String In calibrationItemSet
            Dim calibItem As CalibrationItem
            calibItem = TryCast(calibrationCurveItm.CalibrationItemSet.Item(fileNumberPlusCycleNumber), CalibrationItem)

            If calibItem.Included = False Then
              ExcludedPointsSection.AddChildNode(FILE_AND_CYCLE_NUMBER_XML_NODE, fileNumberPlusCycleNumber, XmlSectionValueNodeType.String)
            End If
          Next
        Next

        caSection.AddChildSection(pointsSection)
        caSection.AddChildSection(ExcludedCurvesSection)
        caSection.AddChildSection(ExcludedPointsSection)
      End If

      ' caSection is attached only once it is complete, so an exception above leaves the
      ' caller's section without a partial definition. The exception is shown in a dialog and
      ' not passed on.
      section.AddChildSection(caSection)


    Catch ex As Exception
      ' Handle unexpected exceptions
      ExceptionManager.Instance.ShowDialog(Nothing, ex)

    End Try
  End Sub

  ''' <summary>
  ''' Load settings from .bia file.
  ''' </summary>
  ''' <param name="section">XmlSection containing all info</param>
  ''' <remarks>No return value because error messages should not be shown for the cases where settings don't exist in .bia file
  ''' </remarks>
  Friend Sub LoadSettings(ByVal section As XmlSection, ByRef message As String, _
      ByVal concentrationAnalysisInstance As ConcentrationAnalysis, _
      ByVal openedFromTemplate As Boolean)

    ' Any exception ends the load and adds its text to message, which the caller shows. Values
    ' read before it, such as the name or flow cell, keep their new values.
    Try
      Dim calibEvalSecion As XmlSection
      ' Read concentration analysis data
      calibEvalSecion = section.GetSection(CONCENTRATION_ANALYSIS_XML_SECTION)
      ' When the file has no concentration analysis section, nothing is changed.
      If Not calibEvalSecion Is Nothing Then

        Dim pointsSection As XmlSection
        Dim excludedCurvesSection As XmlSection
        Dim excludedPointsSection As XmlSection
        Dim subSection As XmlSection
        Dim xNode As Xml.XmlNode
        ' These locals refer to the same Hashtable objects as the fields, not copies, so changes
        ' through them change this object.
        Dim calibrationGroupCollection As Hashtable = _calibrationGroupCollection
        Dim calibrationControlSampleGroupCollection As Hashtable = _controlSampleGroupCollection
        Dim calibrationSampleGroupCollection As Hashtable = _sampleGroupCollection
        Dim curveItem As CalibrationCurveItem
        Dim points As New Hashtable

        'Load Name
        subSection = New XmlSection(calibEvalSecion.GetNode(EVAL_ITEM_NAME_XML_NODE))
        ' The name is stored on the analysis instance, not on this object.
        concentrationAnalysisInstance.Name = subSection.GetString()

        'Load FlowCell
        subSection = New XmlSection(calibEvalSecion.GetNode(FLOW_CELL_XML_NODE))
        _flowCell = subSection.GetString()

        'Load ReportPoint
        subSection = New XmlSection(calibEvalSecion.GetNode(REPORT_POINT_XML_NODE))
        _reportPoint = subSection.GetString()

        ' Load ResponseType
        subSection = New XmlSection(calibEvalSecion.GetNode(RESPONSE_TYPE_XML_NODE))
        CalibResponseType = subSection.GetString()

        ' Load Fitting function
        subSection = New XmlSection(calibEvalSecion.GetNode(FITTING_FUNCTION_XML_NODE))
        _fittingFunction = subSection.GetString()


        If openedFromTemplate Then
          subSection = New XmlSection(calibEvalSecion.GetNode(CURVE_TYPE_XML_NODE))
          ' Enum.Parse throws ArgumentException for a name that is not a CurveType member, and
          ' the catch below then ends the load.
          _selectedCurveType = CType([Enum].Parse(GetType(CurveType), subSection.GetString()), CurveType)
          subSection = New XmlSection(calibEvalSecion.GetNode(CURVE_INDEX_XML_NODE))
          ' Used with the curve type by VerifySettings to find the flow cell again when the
          ' stored name is not in the data.
          _selectedCurveIndex = subSection.GetInteger()
        End If


        If Not openedFromTemplate Then
          ' Opened from .bia file: Read included and excluded curves. When templates are opend 
          ' all curves are included.

          pointsSection = calibEvalSecion.GetSection(POINTS_XML_SECTION)
          ' Add included points
          ' Look for "FileAndCycleNumber" node and add them 
          For Each xNode In pointsSection.GetChildNodes("")
            subSection = New XmlSection(xNode)
            ' Key and value are both the file and cycle number text. A key already present,
            ' written once per group that holds it, is stored once.
            points(subSection.GetString()) = subSection.GetString()
          Next

          ' Update the CalibrationData object.
          concentrationAnalysisInstance.UpdateCalibrationData(Me, message, True, _
                                                               openedFromTemplate, points, True, True)

          ' Update excluded curves. Look for "CurveNumber" nodes within the "ExcludedCurves" subSection
          excludedCurvesSection = calibEvalSecion.GetSection(EXCLUDED_CURVE_XML_SECTION)
          ' This runs after UpdateCalibrationData, so exclusions apply to the groups that exist
          ' after that call.
          For Each xNode In excludedCurvesSection.GetChildNodes("")
            subSection = New XmlSection(xNode)
            ' A Hashtable returns Nothing for an unknown key, so a curve number with no
            ' calibration group throws here and ends the load.
            CType(calibrationGroupCollection.Item(subSection.GetInteger()), CalibrationCurveItem).Included = False
          Next

          ' Update the excluded Points. Look for "FileAndCycleNumber" nodes within the "ExcludedPoints" subsection
          ' Cycle numbers can be present in any number of calibration curves.

          excludedPointsSection = calibEvalSecion.GetSection(EXCLUDED_POINTS_XML_SECTION)
          ' Parse through each node in the Excluded Points section
          For Each xNode In excludedPointsSection.GetChildNodes("")

            ' For each cycle number, parse through every calibration curve, then calibration collection
            ' and set Included = False for the cycle number in question.
            subSection = New XmlSection(xNode)

            ' Parse through each calibration curve group.
            For Each calibrationGroupNumber As Integer In calibrationGroupCollection.Keys
              ' A point key can be held by several groups. Every group that holds it gets the
              ' point excluded, not only the first.
              curveItem = _
                  CType(calibrationGroupCollection.Item(calibrationGroupNumber), CalibrationCurveItem)
              If curveItem.CalibrationItemSet.ContainsKey(subSection.GetString()) Then
                ' Assign included = false for the cycle number in question.
                CType(curveItem.CalibrationItemSet. _
                      Item(subSection.GetString()), CalibrationItem).Included = False
              End If
            Next

            For Each calibrationGroupNumber As Integer In calibrationControlSampleGroupCollection.Keys
              curveItem = _
                  CType(calibrationControlSampleGroupCollection.Item(calibrationGroupNumber), CalibrationCurveItem)
              If curveItem.CalibrationItemSet.ContainsKey(subSection.GetString()) Then
                ' Assign included = false for the cycle number in question.
                CType(curveItem.CalibrationItemSet. _
                      Item(subSection.GetString()), CalibrationItem).Included = False
              End If
            Next
            For Each calibrationGroupNumber As Integer In calibrationSampleGroupCollection.Keys
              curveItem = CType(calibrationSampleGroupCollection.Item(calibrationGroupNumber), CalibrationCurveItem)
              If curveItem.CalibrationItemSet.ContainsKey(subSection.GetString()) Then
                ' Assign included = false for the cycle number in question.
                CType(curveItem.CalibrationItemSet. _
                      Item(subSection.GetString()), CalibrationItem).Included = False
              End If
            Next
          Next

          ' Get updated data, update concentrations and graphs.
          concentrationAnalysisInstance.UpdateCalculation(Me)

        End If

      End If

    Catch ex As Exception
      message &= "The saved concentration analysis could not be read completely: " & ex.Message & vbCrLf
    End Try
  End Sub

#End Region

#Region " ICloneable interface implementation "

  ''' <summary>
  ''' Copy this object to a new instance of the same data type.
  ''' </summary>
  ''' <returns>Cloned copy of this object.</returns>
  ''' <remarks>Copy is deep.</remarks>
  Public Function Clone() As Object Implements ICloneable.Clone

    Dim copy As New CalibrationData

    Try
      With copy
        Dim i As Integer
        ' Keys are read as Integer, so a key of another type in a table passed through a setter
        ' makes this loop throw. Each group value must implement ICloneable, so the copy gets
        ' its own group objects.
        For Each i In _calibrationGroupCollection.Keys
          ._calibrationGroupCollection.Add(i, CType(_calibrationGroupCollection(i), ICloneable).Clone())
        Next

        For Each i In _controlSampleGroupCollection.Keys
          ._controlSampleGroupCollection.Add(i, CType(_controlSampleGroupCollection(i), ICloneable).Clone())
        Next

        For Each i In _sampleGroupCollection.Keys
          ._sampleGroupCollection.Add(i, CType(_sampleGroupCollection(i), ICloneable).Clone())
        Next

        ._fittingFunction = _fittingFunction
        ._selectedCurveType = _selectedCurveType
        ._selectedCurveIndex = _selectedCurveIndex
        ' Strings are immutable, so sharing these with the copy is enough.
        ._flowCell = _flowCell
        ._reportPoint = _reportPoint
        ._responseType = _responseType
        ._concentrationUnit = _concentrationUnit
        ._numberOfCyclesInTheFile = _numberOfCyclesInTheFile
      End With

    Catch ex As Exception
      ' Handle unexpected exception
      ExceptionManager.Instance.ShowDialog(Nothing, ex)
    End Try

    Return copy
  End Function

#End Region

End Class

'Contains the information related to each calibrationitem.
Public Class CalibrationItem
  Inherits Object
  Implements IComparable, ICloneable

  ''' <summary>
  ''' Kept as text but must hold an integer, because CompareTo converts it with CInt.
  ''' </summary>
  Private _cycleNumber As String
  Private _sampleConcentration, _relativeResponse, _slope As Double
  Private _reportPoint As ReportPointItem
  Private _sampleId As String
  Private _calibrationCurveNumber As Integer
  ''' <summary>
  ''' New items take part in fitting and are shown on the graph until Included is set to False.
  ''' </summary>
  Private _included As Boolean = True
  Private _type As Solrato.Data.EvaluationDataManagement.CycleASP
  Private _calculatedConcentration As String
  Private _dilutionFactor As Double

  Private _fileNumber As Integer
  Private _toolTipText As String

  Public Sub New(ByVal type As CycleASP, _
                 ByVal cycleNumber As String, _
                 ByVal sampleConcentration As Double, _
                 ByVal reportPoint As ReportPointItem, _
                 ByVal calibrationCurveNumber As Integer, _
                 ByVal sampleId As String, _
                 ByVal fileNumber As Integer, _
                 Optional ByVal slope As Double = 0, _
                 Optional ByVal relativeResponse As Double = 0)

    _type = type
    _cycleNumber = cycleNumber
    _sampleConcentration = sampleConcentration
    _relativeResponse = relativeResponse
    _slope = slope
    _reportPoint = reportPoint
    _sampleId = sampleId
    _calibrationCurveNumber = calibrationCurveNumber
    _fileNumber = fileNumber

  End Sub

  'Parameterless constructor since used to create the clone copy.
  Public Sub New()

  End Sub

  Public ReadOnly Property CycleNumber() As String

    Get
      Return _cycleNumber
    End Get

  End Property

  Public ReadOnly Property SampleConcentration() As Double

    Get
      Return _sampleConcentration
    End Get

  End Property

  Public ReadOnly Property RelativeResponse() As Double

    Get
      Return _relativeResponse
    End Get

  End Property

  Public ReadOnly Property Slope() As Double

    Get
      Return _slope
    End Get

  End Property

  Public ReadOnly Property ReportPoint() As ReportPointItem

    Get
      Return _reportPoint
    End Get

  End Property

  ''' <summary>
  ''' CalibrationCurve property 
  ''' </summary>
  Public Property CalibrationCurve() As Integer

    Get
      Return _calibrationCurveNumber

    End Get
    Set(ByVal Value As Integer)

      _calibrationCurveNumber = Value

    End Set
  End Property

  Public ReadOnly Property SampleId() As String

    Get
      Return _sampleId
    End Get

  End Property

  ''' <summary>
  ''' Included property
  ''' </summary>
  ''' <remarks>
  ''' Cycles when included is true are passed for curve fitting and displaying the 
  ''' data points on the graph.
  ''' </remarks>
  Public Property Included() As Boolean

    Get
      Return _included
    End Get
    Set(ByVal Value As Boolean)

      _included = Value

    End Set
  End Property
  ''' <summary>
  ''' Property CycleType 
  ''' </summary>
  Public Property CycleType() As CycleASP

    Get
      Return _type
    End Get
    Set(ByVal Value As CycleASP)
      _type = Value
    End Set
  End Property

  Public Property CalculatedConcentration() As String

    Get
      Return _calculatedConcentration
    End Get
    Set(ByVal Value As String)
      _calculatedConcentration = Value
    End Set
  End Property

  Public Property DilutionFactor() As Double

    Get
      Return _dilutionFactor
    End Get
    Set(ByVal Value As Double)
      _dilutionFactor = Value
    End Set
  End Property

  Public ReadOnly Property FileNumber() As Integer

    Get
      Return _fileNumber
    End Get

  End Property

  ''' <summary>
  ''' ToolTipText property
  ''' </summary>
  ''' <remarks>Used for storing the ToolTip to be dispalyed for the calibration items</remarks>
  Public Property ToolTipText() As String

    Get
      Return _toolTipText
    End Get
    Set(ByVal Value As String)
      _toolTipText = Value
    End Set
  End Property

  ''' <summary>
  ''' Copy this object to a new instance of the same data type.
  ''' </summary>
  ''' <returns>Cloned copy of this object.</returns>
  ''' <remarks>Copy is deep.</remarks>
  Public Function Clone() As Object Implements System.ICloneable.Clone

    ' Create a new object to copy member values to
    Dim copy As New CalibrationItem

    Try
      ' Assign member variables
      ' CalibrationItem doesn't inherit from any type, so there
      ' in no need to call MyBase.CopyTo() to copy inherited members.
      With copy

        ' Included and the tooltip are copied along with the other fields, so a clone keeps this
        ' item's exclusion state.
        ._cycleNumber = _cycleNumber
        ._sampleConcentration = _sampleConcentration
        ._relativeResponse = _relativeResponse
        ._slope = _slope
        ._reportPoint = _reportPoint
        ._sampleId = _sampleId
        ._included = _included
        ._calibrationCurveNumber = _calibrationCurveNumber
        ._type = _type
        ._calculatedConcentration = _calculatedConcentration
        ._dilutionFactor = _dilutionFactor
        ._fileNumber = _fileNumber
        ._toolTipText = _toolTipText

      End With

    Catch ex As Exception
      ' Handle unexpected exceptions
      ExceptionManager.Instance.ShowDialog(Nothing, ex)
    End Try

    Return copy
  End Function

  ''' <summary>
  ''' Sort order for calibration points. Only this item's CycleType picks the keys, and the other
  ''' item's type is not checked. Calibration items sort by curve number, then sample
  ''' concentration, then cycle number. All other items sort by sample id, then file number, then
  ''' cycle number.
  ''' </summary>
  Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
    If TypeOf obj Is CalibrationItem Then

      Dim c As CalibrationItem = _
           CType(obj, CalibrationItem)
      ' The cycle number is stored as text but compared as an integer, so cycle "9" sorts before
      ' "10", where a string comparison would put "10" first. Cycle text that is not numeric
      ' makes CInt throw an InvalidCastException.
      Dim thisCycleNumber As Integer = CInt(_cycleNumber)
      Select Case Me._type
        Case CycleASP.Calibration
          If Me._calibrationCurveNumber = c.CalibrationCurve Then
            ' Concentrations are Doubles compared exactly. Values that differ only by rounding,
            ' such as 0.1 + 0.2 and 0.3, count as different, so the cycle number is not used to
            ' order them.
            If Me._sampleConcentration = c.SampleConcentration Then
              Return thisCycleNumber.CompareTo(CInt(c.CycleNumber))
            Else
              Return Me._sampleConcentration.CompareTo(c.SampleConcentration)
            End If
          Else
            Return Me._calibrationCurveNumber.CompareTo(c.CalibrationCurve)
          End If
        Case Else
          If Me._sampleId = c.SampleId Then
            If Me._fileNumber = c.FileNumber Then
              Return thisCycleNumber.CompareTo(CInt(c.CycleNumber))
            Else
              Return Me._fileNumber.CompareTo(c.FileNumber)
            End If
          Else
            ' String.CompareTo uses the current culture, so the order of sample ids can change
            ' with culture settings.
            Return Me._sampleId.CompareTo(c.SampleId)
          End If
      End Select

    End If
    ' Anything that is not a CalibrationItem, including Nothing, compares as equal to this item.
    Return 0
  End Function

End Class
