''' <summary>
''' Holds one cut-off level and how it is derived: typed in directly, or in Automatic mode
''' computed as the control average plus NrOfStDev standard deviations. Level and NrOfStDev are
''' kept consistent only while the mode is Automatic.
''' </summary>
Public Class CutOff
    Private _cursorId As Integer
    Private _level As Double
    Private _nrOfStDev As Double
    Private _cutOffMode As CutOffMode
    Private WithEvents _controlSampleSeries As ControlSampleSeries
    Private _controlSampleName As String ' used by Open() because _cotnrolSampleSeries me be null
    ''' <summary>
    ''' Used both by the constructor and by SetDefaultFromControlSampleSeries.
    ''' </summary>
    Private Const _DEFAULT_NO_STDEV As Integer = 3

    Friend Sub New()
        _nrOfStDev = _DEFAULT_NO_STDEV
        _cursorId = -1
    End Sub

    ''' <summary>
    ''' Copy constructor
    ''' </summary>
    ''' <remarks>CursorId is not updated automatically</remarks>
    Friend Sub New(ByVal myCutOff As CutOff)
        ' the order is important here
        CutOffMode = myCutOff.CutOffMode
        ' Mode is copied first so the Level and NrOfStDev setters below recalculate in the
        ' copied mode. The series must be in place before Level, or Automatic mode
        ' back-calculates no offset. NrOfStDev is copied last, so in Automatic mode the final
        ' level is recomputed from the series and the copied offset. Events raised here reach
        ' no handler, since none can be attached before construction ends.
        ControlSampleSeries = myCutOff.ControlSampleSeries
        _controlSampleName = myCutOff.ControlSampleName
        CursorId = myCutOff.CursorId
        Level = myCutOff.Level
        NrOfStDev = myCutOff.NrOfStDev
    End Sub

    ''' <summary>
    ''' Raised only by the Level and NrOfStDev setters. UpdateLevel, UpdateStDevOffset and Open
    ''' write the fields without raising anything.
    ''' </summary>
    Friend Event UpdatedCutOffLevel(ByVal level As Double)
    Friend Event UpdatedCutOffStDevOffset(ByVal offset As Double)

    ''' <summary>
    ''' Cut off mode
    ''' </summary>
    ''' <remarks></remarks>
    Friend Property CutOffMode() As CutOffMode
        Get
            Return _cutOffMode
        End Get
        Set(ByVal value As CutOffMode)
            ' Changing the mode recalculates nothing. Call UpdateLevel or
            ' SetDefaultFromControlSampleSeries afterwards to bring the level in line.
            _cutOffMode = value
        End Set
    End Property

    ''' <summary>
    ''' Control sample series (time stamp) to use as basis for automated cut-off level caluclation
    ''' </summary>
    ''' <remarks>If there is no associated ControlSampleSeries (CSS), the cutoff must be string.empty,
    ''' except when the CutOff is currently beeing used by a CutOffProgressDialog (not yet implemented).
    ''' In that circumstance the ControlSampleSeries should be set, though the ControlSampleSeries.StandardDevation and
    ''' CSS.AverageReponse might still be NaN - if so the CutOff.level and CutOff.NoStDev should be set to NaN.
    ''' </remarks>
    Friend Property ControlSampleSeries() As ControlSampleSeries
        Get
            Return _controlSampleSeries
        End Get
        Set(ByVal value As ControlSampleSeries)
            ' control must not be the same as this not to trigger recursive updates with textbox control events
            ' and different from Nothing not to trigger handling of NothingReference in same way
            If _controlSampleSeries Is value Then Exit Property

            _controlSampleSeries = value
            ' The name is kept apart from the series so Save can write it and Open can restore
            ' it while no series is attached.
            If _controlSampleSeries IsNot Nothing Then _controlSampleName = _controlSampleSeries.SampleName
        End Set
    End Property

    ''' <summary>
    ''' Name of control sample
    ''' </summary>
    ''' <remarks>This is intended to be used as an alternative to ControlSampleSeries
    ''' when initializing the object from Open(..). If _controlSampleSeries is not Nothing
    ''' this property must be the same as _controlSampleSeries.</remarks>
    Friend ReadOnly Property ControlSampleName() As String
        Get
            Return _controlSampleName
        End Get
    End Property

    ''' <summary>
    ''' Current cut off level 
    ''' </summary>
    ''' <remarks>This is used as setting for automatic CutOffMode, and
    ''' as as result of calculations when used for cutOffMode Specify.
    ''' UpdatedCutOffLevel is not rasied as result of automated update</remarks>
    Friend Property Level() As Double
        Get
            Return _level
        End Get
        Set(ByVal value As Double)
            _level = value
            ' In Automatic mode the offset is back-calculated from the new level, without
            ' raising UpdatedCutOffStDevOffset.
            If _cutOffMode = CutOffMode.Automatic Then UpdateStDevOffset()
            RaiseEvent UpdatedCutOffLevel(_level)
        End Set
    End Property

    ''' <summary>
    ''' Number of standard deviations the cut off level is offset from the average level of the control sample.
    ''' </summary>
    ''' <remarks>For _cutOffMode Automatic the _nrOfStDev setting can only be NaN if the ControlSampleSeries.StandardDevation is
    ''' NaN. If so the Nr of STD is NA and defined as Unknown or invalid.
    ''' When the user sets _nrOfStDev to NaN this results in an automated calculation of cut off level which results in 
    ''' an insignifant cut off level for all data points.
    ''' If _controlSampleSeries.AverageResponse or _controlSampleSeries.StandardDeviation is NaN this indicates
    ''' Unknown or invalid values, not possible to calculate the CutOffLevel.
    ''' UpdatedCutOffStDevOffset is not rasied as result of automated update</remarks>
    Friend Property NrOfStDev() As Double
        Set(ByVal value As Double)
            ' allow any value between NaN and Double.MaxValue, upper limit or _cutOffSeparation should be 
            ' defined by viewbox not by the cut off object.
            _nrOfStDev = value
            ' In Specify mode the level is not touched, yet UpdatedCutOffLevel is still raised
            ' with the current level.
            If _cutOffMode = CutOffMode.Automatic Then UpdateLevel()
            RaiseEvent UpdatedCutOffStDevOffset(_nrOfStDev)
            RaiseEvent UpdatedCutOffLevel(_level)


        End Set
        Get
            ' If cutOffMode Automatic and a valid CntrolSampleSeries then perform some logical checks on nr of STD.
            If _cutOffMode = CutOffMode.Automatic AndAlso _controlSampleSeries IsNot Nothing Then
                ' If the user tries to change CutOff manually ( change CutOff Mode from Automatic to Specified)
                ' but _cutOffControlSampleSeries.StandardDeviation = NaN then NrOfstD must be shown as NaN (Not a Number)
                If _controlSampleSeries.StandardDeviation.Equals(Single.NaN) Then
                    ' Reading this property can overwrite the stored offset, so a following
                    ' Save omits the noStDev node.
                    _nrOfStDev = Double.NaN
                End If
            End If
            Return _nrOfStDev
        End Get
    End Property


    Friend Property CursorId() As Integer
        Get
            Return _cursorId
        End Get
        Set(ByVal value As Integer)
            _cursorId = value
        End Set
    End Property

    ''' <summary>
    ''' Calculate _level using Automatic settings ie _controlSampleSeries and _nrOfStDev
    ''' </summary>
    ''' <remarks>The Automated Level calculations are set, either when setting _cutOffMode to Automatic,
    ''' by setting _controlSampleSeries to a valid value or by setting _nrOfStDev to NaN (the only possible
    ''' value for _nrOfStDev for _cutOffMode Automatic. UpdateCutOffLevel is not rasied as result of automated update</remarks>
    Friend Sub UpdateLevel()
        ' Specify mode keeps the typed level untouched.
        If Not _cutOffMode = CutOffMode.Automatic Then Return
        ' If cutOffMode Automatic and a valid CntrolSampleSeries then perform some logical checks on nr of STD.
        If _controlSampleSeries IsNot Nothing Then
            ' If the AverageResponse or StandardDeviation is NaN then level cannot be caluclated
            If Not (_nrOfStDev.Equals(Double.NaN) Or _controlSampleSeries.AverageResponse.Equals(Single.NaN) _
                Or _controlSampleSeries.StandardDeviation.Equals(Single.NaN)) Then
                ' The NaN checks above use Equals because NaN = NaN is False, while Equals
                ' returns True for two NaN values. Example: average 1.2, standard deviation
                ' 0.1 and 3 deviations give a level of 1.5.
                _level = _controlSampleSeries.AverageResponse + _nrOfStDev * _controlSampleSeries.StandardDeviation
                Return
            End If
        End If
        ' If no valid controlSampleSeries or _controlSampleSeries.StandardDeviation or _
        ' _controlSampleSeries.AverageResponse is not yet avaliable, i.e not calculated, 
        '  then it it is not possible to set the cutOffLevel and therefore it is set to NaN
        If _controlSampleSeries Is Nothing OrElse Not _controlSampleSeries.HasValidStatistics Then
            ' If a series with valid statistics is held but the formula above was skipped,
            ' e.g. because _nrOfStDev is NaN, _level keeps its previous value.
            _level = Single.NaN
        End If
    End Sub

    ''' <summary>
    ''' Sets NrOFStDev according to current values in CutOffLevel &amp; _controlSampleSeries
    ''' </summary>
    ''' <remarks>The direct result from switching Automated CutOffMode on and by 
    ''' changing _controlSampleSeries. UpdatedCutOffStDevOffset is not rasied as 
    ''' result of automated update</remarks>
    Friend Sub UpdateStDevOffset()
        ' If cutOffMode Automatic and a valid CntrolSampleSeries then perform some logical checks on nr of STD.
        If _controlSampleSeries Is Nothing Then Return

        ' If the level or cut off is NaN then _nrOfStnDev cannot be caluclated
        If Not (_level.Equals(Single.NaN) Or _controlSampleSeries.AverageResponse.Equals(Single.NaN) _
                Or _controlSampleSeries.StandardDeviation.Equals(Single.NaN)) Then

            ' A zero deviation would make the division below yield infinity or NaN, so the
            ' offset is marked unknown instead.
            If _controlSampleSeries.StandardDeviation = 0.0 Then
                _nrOfStDev = Single.NaN
                Return

            End If
            ' Example: level 1.5, average 1.2 and deviation 0.1 give 3 deviations. This method
            ' does not check the mode; callers do. When any input is NaN, _nrOfStDev keeps its
            ' previous value.
            _nrOfStDev = (_level - _controlSampleSeries.AverageResponse) / _controlSampleSeries.StandardDeviation
        End If

    End Sub

    ''' <summary>
    ''' Sets _level according to ControlSampleSeries.AverageReponse and ControlSampleSeries.STdevation and
    ''' _nrOfStDev = 3;
    ''' </summary>
    ''' <remarks>Invoked to reset CutOff to default values. _nrOfStDev = 3.0
    ''' This satisfies the required response ranges when changing CutOffMode between Specify and Automatic
    ''' </remarks>
    Friend Sub SetDefaultFromControlSampleSeries()
        ' ControlSampleSeries must be set before calling. In Specify mode UpdateLevel does
        ' nothing, so only the offset is reset.
        If _controlSampleSeries.HasValidStatistics Then
            ' Default Nr Of STD deviations is 3;
            _nrOfStDev = _DEFAULT_NO_STDEV
            ' Calculate Cut our Level, _level = _controlSampleSeries.AverageResponse + _nrOfStDev * _controlSampleSeries.StandardDeviation;
            UpdateLevel()
        Else
            ' The offset is left as it was.
            _level = Single.NaN
        End If
    End Sub

#Region "XML save and open"

    ''' <summary>
    ''' These names are the keys in saved settings files. Renaming any of them stops existing
    ''' files from loading.
    ''' </summary>
    Private Const _CUTOFF_MODE_NODE As String = "cutOffMode"
    Private Const _LEVEL_NODE As String = "level"
    Private Const _NOSTDEV_NODE As String = "noStDev"
    Private Const _SELECTED_CONTROL_SAMPLE_NODE As String = "selectedControlSample"

    ''' <summary>
    ''' Save setting to XML data.
    ''' </summary>
    ''' <remarks>Only for children to override.</remarks>
    Friend Overridable Sub Save(ByVal section As Solrato.XmlManagement.XmlSection)
        ' save the name of _cutOffMode to an xml attribute
        section.AddChildNode(_CUTOFF_MODE_NODE, _cutOffMode.ToString, XmlManagement.XmlSectionValueNodeType.Attribute)
        ' save the name of _cutOffCP timestamp (_controlSampleSeries)
        section.AddChildNode(_SELECTED_CONTROL_SAMPLE_NODE, _controlSampleName, XmlManagement.XmlSectionValueNodeType.Attribute)
        ' save _level to Xml
        section.AddChildNode(_LEVEL_NODE, _level)
        ' save _nrOfStDev to Xml if not NaN; NaN will be used if missing node in Open(..)
        If Not _nrOfStDev.Equals(Double.NaN) Then
            section.AddChildNode(_NOSTDEV_NODE, _nrOfStDev)
        End If
    End Sub

    ''' <summary>
    ''' Open settings from XML data.
    ''' </summary>
    ''' <remarks>Only for children to override.</remarks>
    Friend Overridable Sub Open(ByVal section As Solrato.XmlManagement.XmlSection)
        ' If loading data from the setings saved to xml, first parse the _cutOffMode value from _cutOffMode node 
        _cutOffMode = [Enum].Parse(GetType(CutOffMode), section.GetString((_CUTOFF_MODE_NODE)))

        ' The _controlSampleSeries name is accessed throug the reference class _cutOffControlSample
        _controlSampleName = section.GetString((_SELECTED_CONTROL_SAMPLE_NODE))

        ' Fields are written directly, so no events fire and nothing is recalculated. Only the
        ' sample name is restored; the caller has to attach the matching ControlSampleSeries.
        ' Enum.Parse above throws if the saved mode name is not a member of CutOffMode.
        _level = section.GetDouble((_LEVEL_NODE)) ' [_nrOfStDev + _averageResponse(from _controlSampleSeries) * _stDev(from _controlSampleSeries)]
        If section.ContainsSetting(_NOSTDEV_NODE) Then
            _nrOfStDev = section.GetDouble((_NOSTDEV_NODE)) ' Cut off offset
        Else
            _nrOfStDev = Double.NaN ' Unknown or invalid
        End If
    End Sub

#End Region


End Class
