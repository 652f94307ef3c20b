' Holds the calibration data for an affinity-in-solution evaluation as a three-level tree:
' CalibrationData owns a CalibrationCurveCollectionItem, which holds CalibrationCurveItem curves,
' and each curve stores CalibrationItem points under string keys. Points enter through AddPoint,
' which stamps each point with its curve index and creates curves as the indexes grow.
' CalibrationData keeps the index of the selected curve and builds a SampleCurveItem bounded by
' that curve's MinValue and MaxValue. It then forwards chart and control updates to that sample
' curve, so UpdateSampleCurve must run before those forwarding members are used. Each level
' implements ICloneable and copies the level below through its own Clone, so a cloned
' CalibrationData gets new collection and curve objects but shares the same data reader.
Option Strict On 

Friend Class CalibrationCurveCollectionItem
    Implements System.Collections.IEnumerable, ICloneable

    ''' <summary>
    ''' Curves are kept in list order, and a curve's position matches the index passed to AddPoint
    ''' only when indexes arrive in sequence.
    ''' </summary>
    Private _curves As New ArrayList

    ''' <summary>
    ''' Stamps the point with its curve index and adds it under key to the curve at that index,
    ''' creating the curve when index is past the end. assayStepName and concUnit are read only when
    ''' a new curve is created and are ignored for an existing curve.
    ''' </summary>
    Friend Sub AddPoint (ByVal point As CalibrationItem, ByVal key As String, ByVal assayStepName As String, ByVal concUnit As String, ByVal index As Integer)
        point.CalibrationCurveNumber = index
        Dim c As CalibrationCurveItem
        ' A new curve is appended, so it lands at position Count rather than at index, and callers
        ' pass indexes in steps of one: with curves 0 and 1 present, index 2 creates curve 2. For
        ' any non-negative index, index >= Count already covers the Count = 0 test.
        If _curves.Count = 0 or index >= _curves.Count Then
            c = New CalibrationCurveItem(assayStepName, concUnit)
            c.AddCalibrationItem (key, point)
            _curves.Add (c)
        Else
            c = Item(index)
            c.AddCalibrationItem (key, point)
        End If
    End Sub

    ''' <summary>
    ''' Plain cast of the ArrayList entry, so an index outside 0 to Count-1 throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Friend Function Item (ByVal index As Integer) As CalibrationCurveItem
        Return CType (_curves(index), CalibrationCurveItem)
    End Function

    Friend Function Count () As Integer
        Return _curves.Count
    End Function

    Friend Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return _curves.GetEnumerator ()
    End Function

    ''' <summary>
    ''' Fills a fresh collection with the Clone of each curve in the original order, so curve
    ''' positions still match the CalibrationCurveNumber values stamped on the points.
    ''' </summary>
    Friend Function Clone() As Object Implements System.ICloneable.Clone
        Dim copy As CalibrationCurveCollectionItem = New CalibrationCurveCollectionItem()
        Dim curveItem As CalibrationCurveItem
        Dim objEnum As IEnumerator = _curves.GetEnumerator()
        While objEnum.MoveNext ()
            curveItem = CType(objEnum.Current(), CalibrationCurveItem)
            copy._curves.Add (curveItem.Clone ())
        End While
        Return copy
    End Function

End Class

Friend Class CalibrationCurveItem
    Implements System.Collections.IEnumerable, ICloneable

    ''' <summary>
    ''' Points are stored under string keys, and GetCalibrationPoint expects those keys in the form
    ''' fileNumber:cycleNumber.
    ''' </summary>
    Private _calibrationItemSet As New [Shared].SortedCollection ()
    Private _included As Boolean
    Private _assayStep As String
    Private _fileConcentrationUnit As String
    Private _containToFewDataPoints As Boolean = False 'Saves the true/false state if the calibrationcurve contain Too few data points
    ''' <summary>
    ''' Lower and upper values handed to SampleCurveItem when this curve is the one selected in
    ''' CalibrationData. Both stay 0 until they are set.
    ''' </summary>
    Private _minValue As Double
    Private _maxValue As Double

    ''' <summary>
    ''' included defaults to True, so curves created through AddPoint start out included.
    ''' </summary>
    Friend Sub New (ByVal blockName As String, ByVal fileConcentrationUnit As String, Optional ByVal included As Boolean = true)
        _included = included
        _assayStep = blockName
        _fileConcentrationUnit = fileConcentrationUnit
    End Sub

    ''' <summary>
    ''' Private and parameterless so that only Clone can create an empty instance and then fill its
    ''' fields directly.
    ''' </summary>
    Private Sub New()
    End Sub

    Public Sub AddCalibrationItem (ByVal theCyclenumber As String, ByVal theCalibrationItem As CalibrationItem)
        _calibrationItemSet.Add(theCyclenumber, theCalibrationItem)
    End Sub

    ''' <summary>
    ''' Reorders the stored items in place. When they are CalibrationItem objects, the order follows
    ''' CalibrationItem.CompareTo: curve number, then ConcB, then cycle number.
    ''' </summary>
    Public Sub SortCalibrationItems()
        _calibrationItemSet.Items.Sort()
    End Sub

    ''' <summary>
    ''' Rebuilds the storage key from the two numbers, so file 2 and cycle 15 give "2:15". It
    ''' returns Nothing, rather than throwing, when nothing was added under that key.
    ''' </summary>
    Friend Function GetCalibrationPoint (ByVal fileNumber As Integer, ByVal cycleNumber As Integer) As CalibrationItem
        Dim key As String
        key = fileNumber & ":" & cycleNumber
        If not _calibrationItemSet.ContainsKey (key) Then
            Return Nothing
        End If

        Return CType (_calibrationItemSet.Item(key), CalibrationItem)
    End Function

    Friend ReadOnly Property CalibrationItemSet () As [Shared].SortedCollection
        Get
            Return _calibrationItemSet

        End Get
    End Property

    Friend Property Included() As Boolean
        Get
            Return _included
        End Get
        Set (ByVal Value As Boolean)
            _included = Value
        End Set
    End Property

    Friend ReadOnly Property AssayStep() As String
        Get
            Return _assayStep
        End Get
    End Property

    Friend ReadOnly Property FileConcentrationUnit() As String
        Get
            Return _fileConcentrationUnit
        End Get
    End Property

    Friend Property CurveContainsToFewDataPoints() as Boolean
        Get
            return _containToFewDataPoints
        End Get
        Set
            _containToFewDataPoints = Value
        End Set
    End Property

    Friend Property MinValue() as Double
        Get
            Return _minValue
        End Get
        Set
            _minValue = Value
        End Set
    End Property

    Friend Property MaxValue() as Double
        Get
            Return _maxValue
        End Get
        Set
            _maxValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Copies every field into an instance made with the private constructor. The point set is
    ''' copied through SortedCollection.Clone, so how deep that copy goes depends on that method.
    ''' </summary>
    Public Function Clone() as Object Implements System.ICloneable.Clone
        Dim copyObject as Object = new CalibrationCurveItem ()
        TryCast(copyobject,CalibrationCurveItem)._assayStep = _AssayStep
        TryCast(copyobject,CalibrationCurveItem)._calibrationItemSet = DirectCast(_calibrationItemSet.Clone(), [Shared].SortedCollection)
        TryCast(copyobject,CalibrationCurveItem)._fileConcentrationUnit = _fileConcentrationUnit
        TryCast(copyobject,CalibrationCurveItem)._included = _included
        TryCast(copyobject,CalibrationCurveItem)._containToFewDataPoints = _containToFewDataPoints
        TryCast(copyobject,CalibrationCurveItem)._minValue = _minValue
        TryCast(copyobject,CalibrationCurveItem)._maxValue = _maxValue
        Return copyobject
    End Function

    ''' <summary>
    ''' Enumerates the underlying SortedCollection, so For Each yields items in whatever order that
    ''' collection currently holds them.
    ''' </summary>
    Friend Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return _calibrationItemSet.GetEnumerator()
    End Function

End Class

Friend Class CalibrationData
      Implements ICloneable

    ''' <summary>
    ''' Passed to every SampleCurveItem built here, and shared with any copy made by Clone.
    ''' </summary>
    Private _dataReader As Solrato.Data.EvaluationDataManagement.DataReader
    Private _calibrationCurves As New CalibrationCurveCollectionItem()
    Private _responseType As ResponseTypes
    Private _sensorgram As String
    Private _fittingFunction As String
    Private _reportPoint As String
    Private _sampleName As String
    Private _sampleConcBFix As Double

    'Selected CalibrationCurve saved in the evaluationdata.xml
    Private _calibrationCurve As String  ' The range used to calculate the calibration curve
    Private _selectedCalibrationCurveNo As Integer  ' The index of the calibration curve selected
    Private _numberOfCyclesInTheFile As Integer  ' The total number of cycles in the calibration file (not included into the xml file)
    Private _selectedCurveType As Solrato.Data.EvaluationDataManagement.CurveType  ' The curve type selected
    Private _sampleCurve As SampleCurveItem    ' The sample curve belonging to the selected calibration curve
    Private _concUnit As String

    ''' <summary>
    ''' The concentration unit is read once from the reader here and later handed to every sample
    ''' curve. responseType is cast to ResponseTypes without a range check, so an undefined integer
    ''' is kept as it is.
    ''' </summary>
    Friend Sub New (ByVal dataReader As Solrato.Data.EvaluationDataManagement.DataReader, ByVal sensorgram As String, ByVal reportPoint As String, ByVal responseType As Integer, _
        ByVal fittingFunction As String, ByVal selectedCalibrationCurve As String)


        MyBase.New
        _dataReader = dataReader
        _concUnit = dataReader.GetConcentrationUnit(1, Nothing)
        _sensorgram = sensorgram
        _reportPoint = reportPoint
        _responseType = CType( responseType, ResponseTypes)
        _fittingFunction = fittingFunction
        _calibrationCurve = selectedCalibrationCurve
    End Sub

    ''' <summary>
    ''' Sets only the reader and the unit; Clone uses this constructor and copies the remaining
    ''' fields itself.
    ''' </summary>
    Friend Sub New(ByVal dataReader As Solrato.Data.EvaluationDataManagement.DataReader)
        _dataReader = dataReader
        _concUnit = dataReader.GetConcentrationUnit(1, Nothing)
    End Sub

    Public Property NumberOfCyclesInTheFile() As Integer
        Get
            Return _numberOfCyclesInTheFile
        End Get
        Set
            _numberOfCyclesInTheFile = Value

        End Set
    End Property

    Friend Property CalibResponseType() As ResponseTypes
        Get
            Return _responseType
        End Get
        Set
            _responseType = Value
        End Set
    End Property

    Public Property Sensorgram() As String
        Get
            Return _sensorgram
        End Get
        Set
            _sensorgram = Value
        End Set
    End Property

    Public Property FittingFunction() As String
        Get
            Return _fittingFunction
        End Get
        Set
            _fittingFunction = Value
        End Set
    End Property

    Public Property ReportPoint() As String
        Get
            Return _reportPoint
        End Get
        Set
            _reportPoint = Value
        End Set
    End Property

    Friend ReadOnly Property CalibrationCurves() As CalibrationCurveCollectionItem
        Get
            Return _calibrationCurves
        End Get
    End Property

    Public Property CalibrationCurve() As String
        Get
            Return _calibrationCurve
        End Get
        Set
            _calibrationCurve = Value
        End Set
    End Property

    Public Property SelectedCalibrationCurveNo() As Integer
        Get
            Return _selectedCalibrationCurveNo
        End Get
        Set
            _selectedCalibrationCurveNo = Value

        End Set
    End Property

    Public Property SelectedCurveType() As Solrato.Data.EvaluationDataManagement.CurveType
        Get
            Return _selectedCurveType
        End Get
        Set
            _selectedCurveType = Value
        End Set
    End Property

    ''' <summary>
    ''' The curve collection is cloned level by level and the sample curve through
    ''' SampleCurveItem.Clone. The data reader is passed into the new instance and is therefore
    ''' shared with it.
    ''' </summary>
    Public Function Clone() as Object Implements System.ICloneable.Clone
        Dim copy as CalibrationData = new CalibrationData (_dataReader)
        copy._calibrationCurves = DirectCast(_calibrationCurves.Clone (), CalibrationCurveCollectionItem)
        copy._sensorgram = _sensorgram
        copy._reportPoint = _reportPoint
        copy._responseType = _responseType
        copy._fittingFunction = _fittingFunction
        copy._calibrationCurve = _calibrationCurve
        copy._selectedCalibrationCurveNo = _selectedCalibrationCurveNo
        copy._sampleCurve = _sampleCurve
        copy._numberOfCyclesInTheFile = _numberOfCyclesInTheFile
        copy._selectedCurveType = _selectedCurveType
        copy._sampleCurve = _sampleCurve.Clone ()
        copy._concUnit = _concUnit
        _dataReader = _dataReader
        Return copy
    End Function

    ''' <summary>
    ''' Gives the control the current sample curve and then lets that curve fill the control, so
    ''' UpdateSampleCurve must have been called first.
    ''' </summary>
    Friend Sub UpdateAffinityControl (ByVal affinityControl As AffinityStepUserControl, displayPointLabels As boolean)
        affinityControl.SampleCurve = _sampleCurve
_sampleCurve.UpdateAffinityControl (affinityControl, displayPointLabels)
    End Sub

    ''' <summary>
    ''' Delegates entirely to the sample curve, so it has the same precondition as
    ''' UpdateAffinityControl.
    ''' </summary>
    Friend Sub UpdateCalibrationChart(ByVal calibrationChart As AxBchartLib.AxBchart, showPointLabels As Boolean)
        _sampleCurve.UpdateCalibrationChart(calibrationChart, showPointLabels)
    End Sub

    Friend ReadOnly Property SampleCurve() As SampleCurveItem
        Get
            Return _sampleCurve
End Get
End Property

Friend ReadOnly Property ConcUnit() As String

Get
            Return _concUnit
End Get
End Property

    ''' <summary>
    ''' Returns the stored name only while no sample curve exists; afterwards the getter reads the
    ''' curve's own name. A value set here is therefore visible only until the first
    ''' UpdateSampleCurve call.
    ''' </summary>
    Friend Property SampleName() As String
        Get
            If _sampleCurve Is Nothing Then
                Return _sampleName
            End If
            Return _sampleCurve.SampleName
        End Get
        set
            _sampleName = Value
        End Set
    End Property

    ''' <summary>
    ''' Uses the same fallback as SampleName: the stored value applies until a sample curve exists,
    ''' and after that the curve's ConcBFix is returned.
    ''' </summary>
    Friend Property SampleConcBFix() As Double
        Get
            If _sampleCurve Is Nothing Then
                Return _sampleConcBFix
            End If
            Return _sampleCurve.ConcBFix
        End Get
        set
            _sampleConcBFix = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads straight from the sample curve, so it needs UpdateSampleCurve to have been called
    ''' first.
    ''' </summary>
    Friend ReadOnly Property SampleCurveValid() As Boolean
        Get
            Return _sampleCurve.Valid
        End Get
    End Property

    Friend ReadOnly Property SampleCurveErrorMessage() As String
        Get
            Return _sampleCurve.ErrorMessage
        End Get
    End Property

    ''' <summary>
    ''' Looks up the curve by the stored index, so an index with no matching curve throws from the
    ''' collection's Item.
    ''' </summary>
    Friend ReadOnly Property SelectedCalibrationCurve() As CalibrationCurveItem
        Get
            Return _calibrationCurves.Item(_selectedCalibrationCurveNo)
        End Get
    End Property

    ''' <summary>
    ''' Replaces the sample curve with one built from the name and fixed concentration given here,
    ''' bounded by the selected curve's MinValue and MaxValue. If the selected curve spans 0.1 to
    ''' 50, the new sample curve receives 0.1 and 50.
    ''' </summary>
    Friend Sub UpdateSampleCurve(ByVal sampleName As String, ByVal sampleConcBFix As Double, ByVal expression As Solrato.Math.Expression.ExpressionBase)
        _sampleName = sampleName
        _sampleConcBFix = sampleConcBFix
        _sampleCurve = New SampleCurveItem(_dataReader, _sensorgram, _reportPoint, _responseType, _sampleName, _sampleConcBFix, _concUnit, expression, SelectedCalibrationCurve.MinValue, SelectedCalibrationCurve.MaxValue)

    End Sub

    ''' <summary>
    ''' Works like the other overload but builds the sample curve from the XML section. sampleName
    ''' and sampleConcBFix are only stored as fallbacks and are not passed to the new curve, so the
    ''' getters afterwards report the curve's own values.
    ''' </summary>
    Friend Sub UpdateSampleCurve(ByVal sampleName As String, ByVal sampleConcBFix As Double, ByVal expression As Solrato.Math.Expression.ExpressionBase, ByVal section As Solrato.XmlManagement.XmlSection)
        _sampleName = sampleName
        _sampleConcBFix = sampleConcBFix
        _sampleCurve = New SampleCurveItem(_dataReader, _sensorgram, _reportPoint, _responseType, section, _concUnit, expression, SelectedCalibrationCurve.MinValue, SelectedCalibrationCurve.MaxValue)
    End Sub
End Class

Public Class CalibrationItem
    Implements IComparable, ICloneable

    'ConcB   = The concentration value for this calibration point
    'RelativeResponse = the relative response used in the calibration
    'Slope           = Slope value for this calibration point
    '_reportPoint      = a report point object
    '_calibrationCurveNumber = number of the calibaration curve this point
    'belongs to (depends on the number of concentrations ion the file)
    'Included = determines if this point is included in the curve


    Private _fileNumber As Integer
    Private _cycleNumber As Integer
    Private _concB As Double
    Private _calcConcB As Double  'Value calculated from the calibratioin curve
    Private _relativeResponse As Double
    Private _slope As Double
    Private _reportPoint As Data.EvaluationDataManagement.ReportPointItem
    Private _calibrationCurveNumber As Integer
    Private _included As Boolean

    Public Sub New (ByVal fileNumber As Integer, ByVal cycleNumber As Integer, ByVal concB As Double, ByVal reportPoint As Data.EvaluationDataManagement.ReportPointItem, ByVal included As Boolean, ByVal slope As Double, ByVal relativeResponse as Double)

        _cycleNumber = cycleNumber
        _concB = concB
        _relativeResponse = relativeResponse
        _slope = slope
        _reportPoint = reportPoint
        ' CalibrationCurveNumber still holds its default 0 at this point; AddPoint assigns the
        ' actual curve number when the point is added.
        _calibrationCurveNumber = CalibrationCurveNumber
        _included = included
        _fileNumber = fileNumber
        _concB = concB
    End Sub

    Private Sub New ()
    End Sub

    ''' <summary>
    ''' String form of the cycle number; CompareTo converts it back to Integer.
    ''' </summary>
    Friend ReadOnly Property CycleNumber() As String
        Get
            Return _cycleNumber.ToString ()
        End Get
    End Property

    Friend ReadOnly Property CycleNumberInteger() As Integer
        Get
            Return _cycleNumber
        End Get
    End Property

    Public Property ConcB() As Double
        Get
            Return _concB
        End Get
        Set
            _concB = Value
        End Set
    End Property

    Public Property RelativeResponse() As Double
        Get
            Return _relativeResponse
        End Get
        Set
            _relativeResponse = Value
        End Set
    End Property

    Public Property Slope() As Double
        Get
            Return _slope
        End Get
        Set
            _slope = Value
        End Set
    End Property

    Public Property ReportPoint() As Data.EvaluationDataManagement.ReportPointItem
        Get
            Return _reportPoint
        End Get
        Set
            _reportPoint = Value
        End Set
    End Property

    Public Property CalibrationCurveNumber() As Integer
        Get
            Return _calibrationCurveNumber
        End Get
        Set
            _calibrationCurveNumber = Value
        End Set
    End Property

    Public Property Included() As Boolean
        Get
            Return _included
        End Get
        Set
            _included = Value
        End Set
    End Property

    Public Property CalcConcB() As Double
        Get
            Return _calcConcB
        End Get
        Set
            _calcConcB = Value
        End Set
    End Property

    Public Property FileNumber() As Integer
        Get
            Return _fileNumber
        End Get
        Set
            _fileNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' Copies every field, and replaces the report point with the result of its Clone called with
    ''' the report point's own Curve.
    ''' </summary>
    Public Function Clone() as Object Implements ICloneable.Clone
        dim po as new CalibrationItem()
        po._cycleNumber = _cycleNumber
        po._concB = _concB
        po._relativeResponse = _relativeResponse
        po._slope = _slope
        po._reportPoint = _reportPoint.Clone(_reportPoint.Curve)
        po._included = _included
        po._calibrationCurveNumber = _calibrationCurveNumber
        po._calcConcB = _calcConcB
        po._fileNumber = _fileNumber
        po._concB = _concB
        return po
    End Function

    ''' <summary>
    ''' Orders points by curve number, then ConcB, then cycle number. FileNumber is not compared, so
    ''' points from two files with the same curve, ConcB and cycle rank as equal, and any object
    ''' that is not a CalibrationItem compares as 0.
    ''' </summary>
    Public Function CompareTo (ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim calPoint As CalibrationItem
        If TypeOf obj is CalibrationItem then
            calPoint = CType (obj, CalibrationItem)
        Else
            return 0
        End If
        Dim current as Integer
        current = _cycleNumber
        ' For example, (curve 0, conc 5, cycle 8) against (curve 0, conc 5, cycle 3) gives a
        ' positive result, so cycle 3 sorts first. Every curve 1 point sorts after every curve 0
        ' point, whatever its concentration.
        If _calibrationCurveNumber = calPoint.CalibrationCurveNumber Then
            ' ConcB uses exact Double equality, so concentrations that differ only by rounding are
            ' ordered by ConcB instead of reaching the cycle tiebreak.
            If _concB = calpoint.ConcB Then
                return current.CompareTo (CType (calpoint.CycleNumber, Integer))
            Else
                return _concB.CompareTo (calPoint.ConcB)
            end if
        Else
            Return _calibrationCurveNumber.CompareTo (calPoint.CalibrationCurveNumber)
        End If
    End Function

End Class
