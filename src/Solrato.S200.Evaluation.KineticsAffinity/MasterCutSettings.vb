Imports Solrato.XmlManagement

''' <summary>
   ''' Description of MasterCutRanges.
''' </summary>
Public Class MasterCutSettings
	Implements ICloneable

#Region "Constants"
	''' <summary>
	''' Element names of the persisted ranges. The section constructor and Save must use the
	''' same names.
	''' </summary>
	Private Const _START_BEGIN_NODE As String = "injectionStartBegin"

	Private Const _START_END_NODE As String = "injectionStartEnd"

	Private Const _STOP_BEGIN_NODE As String = "injectionStopBegin"

	Private Const _STOP_END_NODE As String = "injectionStopEnd"

       ''' <summary>
       ''' All defaults are zero. HasRanges compares against a literal 0, so changing a default
       ''' also means changing HasRanges.
       ''' </summary>
       Private Const _CUT_RANGE_START_BEGIN As Single = 0
       Private Const _CUT_RANGE_START_END As Single = 0
       Private Const _CUT_RANGE_STOP_BEGIN As Single = 0
       Private Const _CUT_RANGE_STOP_END As Single = 0
#End Region

#Region "Member Variables"
	Private _startBegin As Single = _CUT_RANGE_START_BEGIN

	Private _startEnd As Single = _CUT_RANGE_START_END

	Private _stopBegin As Single = _CUT_RANGE_STOP_BEGIN

	Private _stopEnd As Single = _CUT_RANGE_STOP_END
#End Region

#Region "Construction"
	''' <summary>
	''' New instance with default values
	''' </summary>
	Public Sub New()
	End Sub

	''' <summary>
	''' Reads section with master cut values.
	''' </summary>
	''' <param name="section">
	''' The configuration section.
	''' </param>
	Public Sub New(ByVal section As XmlSection)
		If (section Is Nothing) Then Throw New ArgumentNullException("section")

		With section
			' Values are stored as Double and narrowed to Single here, so precision beyond
			' Single is lost on reload.
			_startBegin = CType(.GetDouble(_START_BEGIN_NODE), Single)
			_startEnd = CType(.GetDouble(_START_END_NODE), Single)
			_stopBegin = CType(.GetDouble(_STOP_BEGIN_NODE), Single)
			_stopEnd = CType(.GetDouble(_STOP_END_NODE), Single)
		End With
	End Sub
#End Region

#Region "Properties"
	''' <summary>
	''' Start of cut range for start of injection.
	''' </summary>
	Public Property StartBegin() As Single
		Get
			Return _startBegin
		End Get
		Set(ByVal value As Single)
			_startBegin = value
		End Set
	End Property

	''' <summary>
	''' End of cut range for start of injection.
	''' </summary>
	Public Property StartEnd() As Single
		Get
			Return _startEnd
		End Get
		Set(ByVal value As Single)
			_startEnd = value
		End Set
	End Property

	''' <summary>
	''' Start of cut range for end of injection.
	''' </summary>
	Public Property StopBegin() As Single
		Get
			Return _stopBegin
		End Get
		Set(ByVal value As Single)
			_stopBegin = value
		End Set
	End Property

	''' <summary>
	''' End of cut range for end of injection.
	''' </summary>
	Public Property StopEnd() As Single
		Get
			Return _stopEnd
		End Get
		Set(ByVal value As Single)
			_stopEnd = value
		End Set
	End Property

	''' <summary>
	''' True if any cut range value isn't the default value
	''' </summary>
	Public ReadOnly Property HasRanges() As Boolean
		Get
			' This is also True for a pair with begin >= end, even though Contains and Cut
			' skip such a pair.
			Return _startBegin <> 0 OrElse _startEnd <> 0 OrElse _stopBegin <> 0 OrElse _stopEnd <> 0
		End Get
	End Property
#End Region

#Region "Interface"
	''' <summary>
	''' Creates new instance of <see cref="MasterCutSettings"/> andinitialized it with 
	''' values from this instance.
	''' </summary>
	''' <returns>Cloned master cut values.</returns>
	Public Function CloneMe() As Object
		Return Clone()
	End Function

	Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
		Return Me.CloneMe()
	End Function

	Public Function Clone() As MasterCutSettings
		' MemberwiseClone is a full copy because every field is a Single value.
		Return DirectCast(MemberwiseClone(), MasterCutSettings)
	End Function

	''' <summary>
	''' Indicates whether the current object is equal to another object of the same type.
	''' </summary>
	''' <param name="obj">
	''' An object to compare with this object.
	''' </param>
	''' <returns>
	''' true if the current object is equal to the other parameter; otherwise, false.
	''' </returns>
	Public Overrides Function Equals(ByVal obj As Object) As Boolean
		Dim masterSettingsToCompare As MasterCutSettings = TryCast(obj, MasterCutSettings)
		If masterSettingsToCompare Is Nothing Then Return False

		' Exact Single comparison. Values that differ only by rounding are not equal.
		Return _startBegin = masterSettingsToCompare._startBegin AndAlso _
			   _startEnd = masterSettingsToCompare._startEnd AndAlso _
			   _stopBegin = masterSettingsToCompare._stopBegin AndAlso _
			   _stopEnd = masterSettingsToCompare._stopEnd
	End Function

	''' <summary>
	''' Save the cut range settings to configuration file.
	''' </summary>
	''' <param name="section">
	''' The configuration file section where to save settings.
	''' </param>
	''' <returns>
	''' Success in storing values as boolean.
	''' </returns>
	Public Function Save(ByVal section As XmlSection) As Boolean
		If (section Is Nothing) Then Throw New ArgumentNullException("section")

		With section
			.AddChildNode(_START_BEGIN_NODE, CDbl(_startBegin))
			.AddChildNode(_START_END_NODE, CDbl(_startEnd))
			.AddChildNode(_STOP_BEGIN_NODE, CDbl(_stopBegin))
			.AddChildNode(_STOP_END_NODE, CDbl(_stopEnd))
		End With

		' Always returns True. A failure can only surface as an exception.
		Return True
	End Function

	''' <summary>
	''' Check if (starts or stops) cut ranges contains given value.
	''' </summary>
	''' <param name="xValue">
	''' The value for time to check.
	''' </param>
	''' <param name="endTime">
	''' The end time of injection to check.
	''' </param>
	''' <returns>
	''' True if cut range contains value.
	''' </returns>
	Public Function Contains(ByVal xValue As Single, _
							 ByVal endTime As Single _
							 ) As Boolean
		' AndAlso binds tighter than OrElse, so the start and stop checks are independent. A
		' pair with begin >= end never matches, and bounds are inclusive. The start range is
		' compared to xValue directly. The stop range is offset by endTime: stopBegin -2,
		' stopEnd 5 and endTime 100 match 98 to 105.
		Return _startBegin < _startEnd AndAlso xValue >= _startBegin AndAlso xValue <= _startEnd OrElse _
			   _stopBegin < _stopEnd AndAlso xValue >= endTime + _stopBegin AndAlso xValue <= endTime + _stopEnd
	End Function

	''' <summary>
	''' Copies the values of this CutRangeSettings to another instance.
	''' </summary>
	''' <param name="cutRanges">
	''' Another instance to copy the values to.
	''' </param>
	Public Sub CopyTo(ByVal cutRanges As MasterCutSettings)
		If cutRanges Is Nothing Then Throw New ArgumentNullException("cutRanges")
		cutRanges.StartBegin = _startBegin
		cutRanges.StartEnd = _startEnd
		cutRanges.StopBegin = _stopBegin
		cutRanges.StopEnd = _stopEnd
	End Sub

	''' <summary>
	''' Does all cut including master cut, detail cut.
	''' </summary>
	Public Shared Sub CutMasterAndDetail(ByVal sampleSubSet As SampleSubSetItem, _
										 ByVal masterSettings As MasterCutSettings, _
										 ByVal detailCuts As String())
		' A Nothing masterSettings or detailCuts reapplies whatever the subset's cut handler
		' of that type already holds.
		If sampleSubSet Is Nothing Then Throw New ArgumentNullException("sampleSubSet")

		'initialize
		For Each curveItem As KinCurveItem In sampleSubSet
			' Every curve is prepared before any cut is applied, including curves that end up
			' with no cuts.
			curveItem.PrepareForCut()
		Next

		'cut master and detail
		Dim hasCuts As Boolean = False
		If (masterSettings IsNot Nothing) Then
               If masterSettings.Cut(sampleSubSet) Then
                   hasCuts = True
               End If
           Else
               If sampleSubSet.GetCutHandler(EnumsAndHelp.CutType.Master).Cut() Then hasCuts = True
           End If

           If (detailCuts IsNot Nothing) Then
               If sampleSubSet.GetCutHandler(EnumsAndHelp.CutType.Detail).Cut(detailCuts) Then
                   hasCuts = True
               End If
           Else
               If sampleSubSet.GetCutHandler(EnumsAndHelp.CutType.Detail).Cut() Then
                   hasCuts = True
               End If
           End If

           'if no current cuts
           If hasCuts = False Then
               For Each curveItem As KinCurveItem In sampleSubSet
                   curveItem.RestoreArraysBeforeCut()
                   curveItem.ClearArraysBeforeCut()
               Next
           End If 
	End Sub

	' ************************************************************************

	''' <summary>
	''' Cuts all parts of the curves according to the master cut values.
	''' </summary>
	''' <param name="sampleSubSet">
	''' Curves to cut.
	''' </param>
	''' <returns>
	''' True if cuts were made and false if not.
	''' </returns>
	Private Function Cut(ByVal sampleSubSet As SampleSubSetItem) As Boolean
		Dim hasCut As Boolean = False
		' The master stack is cleared first, so repeated calls do not pile up master cuts.
		sampleSubSet.GetCutHandler(EnumsAndHelp.CutType.Master).CutStack.Clear()

		For Each curveItem As KinCurveItem In sampleSubSet

               For i As Integer = 0 To curveItem.NoInjections - 1

                   ' curveItem(i) is used here as the start time of injection i.
                   Dim injectionStartTime As Double = curveItem(i)
                   Dim injectionStopTime As Double = curveItem.InjectionStopTime(i)
                   ' The start range is relative to each injection start. Start 120, startBegin
                   ' -5 and startEnd 10 give a cut from 115 to 130.
                   If Cut(sampleSubSet, curveItem, injectionStartTime + _startBegin, injectionStartTime + _startEnd) Then
                       hasCut = True
                   End If
                   If Cut(sampleSubSet, curveItem, injectionStopTime + _stopBegin, injectionStopTime + _stopEnd) Then
                       hasCut = True

                   End If
               Next

           Next curveItem

		Return hasCut
       End Function

       Private Shared Function Cut(ByVal subSet As SampleSubSetItem, ByVal curve As KinCurveItem, ByVal fromX As Double, ByVal toX As Double) As Boolean
		' Empty or reversed ranges produce no command. With the all-zero defaults, nothing is
		' cut.
		If fromX < toX Then
               ' The format is cycle:from:to with two decimals, in invariant culture so the
               ' decimal point is "." in every locale. Cycle "C1", 115 and 130 give
               ' "C1:115.00:130.00".
               Dim command As String = curve.CycleName & ":" & fromX.ToString("0.00", System.Globalization.NumberFormatInfo.InvariantInfo) & ":" & toX.ToString("0.00", System.Globalization.NumberFormatInfo.InvariantInfo)
               subSet.GetCutHandler(EnumsAndHelp.CutType.Master).CutAndPush(command)
               Return True
		End If

		Return False
	End Function
#End Region

End Class
