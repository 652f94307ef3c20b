' Keeps eight independent lists of Single arrays, each holding curve segments for one
' CurveSegmentType: reference, corrected, subtracted or subtracted-corrected X and Y values. Every
' member except the full clear routes through GetSegments, which picks the list for the given
' type, so adding, reading, replacing, counting and clearing by type all act on that one list.
' Segments must be appended with Add before they can be read or replaced by index. Nothing keeps
' the X and Y lists of a pair at equal counts.
Imports Solrato.X100.Evaluation.Shared



Friend Class CurveSegmentManager
	
#Region "Member Variables"
	Private _referenceXSegments As New ArrayList
	Private _referenceYSegments As New ArrayList
	Private _referenceCorrectedXSegments As New ArrayList
	Private _referenceCorrectedYSegments As New ArrayList
	Private _referenceSubtractedXSegments As New ArrayList
	Private _referenceSubtractedYSegments As New ArrayList
	Private _referenceSubtractedCorrectedXSegments As New ArrayList
	Private _referenceSubtractedCorrectedYSegments As New ArrayList
#End Region
	
#Region "Properties for Segments"
	''' <summary>
	''' Index addresses an existing entry of the type's list: the getter casts it back to Single()
	''' and the setter replaces it, so an index at or past count throws instead of appending.
	''' </summary>
	Friend Property segment(ByVal type As CurveSegmentType, ByVal index As Integer) As Single()
		Get
			Return CType(GetSegments(type)(index), Single())
		End Get
		Set(ByVal Value As Single())
			GetSegments(type)(index) = Value
		End Set
	End Property


	Friend ReadOnly Property segmentLength(ByVal type As CurveSegmentType, ByVal index As Integer) As Integer
		Get
			Return Me.segment(type, index).Length
		End Get
	End Property
	
	''' <summary>
	''' Being the default property, manager(type) returns how many segments that type holds.
	''' </summary>
	Default Friend ReadOnly Property count(ByVal type As CurveSegmentType) As Integer
		Get
			Return GetSegments(type).Count
		End Get
	End Property

	
#End Region
	
#Region "Clear Methods"
	Friend Sub [clear]()
		_referenceXSegments.Clear()
		_referenceYSegments.Clear()
		_referenceCorrectedXSegments.Clear()
		_referenceCorrectedYSegments.Clear()
		_referenceSubtractedXSegments.Clear()
		_referenceSubtractedYSegments.Clear()
		_referenceSubtractedCorrectedXSegments.Clear()
		_referenceSubtractedCorrectedYSegments.Clear()
	End Sub
	
	Friend Sub [clear](ByVal type As CurveSegmentType)
		GetSegments(type).Clear()
	End Sub
#End Region
	
#Region "Add Segment Methods"
	Friend Sub Add(ByVal segment() As Single, ByVal type As CurveSegmentType)
		GetSegments(type).Add(segment)
	End Sub
#End Region
	
#Region "Constructor (empty)"
	Public Sub New()
		MyBase.New()
	End Sub
#End Region
	
#Region "Helper Methods"
	''' <summary>
	''' Types outside the eight cases return Nothing, so the calling member then fails with a
	''' NullReferenceException.
	''' </summary>
	Private Function GetSegments(ByVal type As CurveSegmentType) As ArrayList
		Select Case type
			Case CurveSegmentType.referenceXValues : Return _referenceXSegments
			Case CurveSegmentType.referenceYValues : Return _referenceYSegments
			Case CurveSegmentType.referenceCorrectedXValues : Return _referenceCorrectedXSegments
			Case CurveSegmentType.referenceCorrectedYValues : Return _referenceCorrectedYSegments
			Case CurveSegmentType.referenceSubtractedXValues : Return _referenceSubtractedXSegments
			Case CurveSegmentType.referenceSubtractedYValues : Return _referenceSubtractedYSegments
			Case CurveSegmentType.referenceSubtractedCorrectedXValues : Return _referenceSubtractedCorrectedXSegments
			Case CurveSegmentType.referenceSubtractedCorrectedYValues : Return _referenceSubtractedCorrectedYSegments
			Case Else : Return Nothing
		End Select
	End Function
#End Region
End Class
