
''' <summary>
''' Stores six lists of Single arrays, one per SegmentType: X, Y and reference Y values, plus the
''' corrected form of each. GetSegments maps each type to its list, and the indexed property,
''' length, count and Add all go through it, so segments must be added before they are read or
''' replaced by index. Clear empties all six at once; no member clears a single type alone.
''' </summary>
Friend Class SegmentManager
	
#Region "Member Variables"
	Private _xSegments As New ArrayList
	Private _ySegments As New ArrayList
	Private _referenceYSegments As New ArrayList
	Private _correctedXSegments As New ArrayList
	Private _correctedYSegments As New ArrayList
	Private _correctedReferenceYSegments As New ArrayList
#End Region
	
#Region "Properties for Segments"
	''' <summary>
	''' The setter overwrites an existing slot; an index at or beyond count throws rather than
	''' growing the list.
	''' </summary>
	Friend Property segment(ByVal type As SegmentType, ByVal index As Integer) As Single()
		Get
			Return CType(GetSegments(type)(index), Single())
		End Get
		Set(ByVal Value As Single())
			GetSegments(type)(index) = Value
		End Set
	End Property
	
	
	Friend ReadOnly Property segmentLength(ByVal type As SegmentType, ByVal index As Integer) As Integer
		Get
			Return Me.segment(type, index).Length
		End Get
	End Property
	
	''' <summary>
	''' Default property, so manager(type) yields the segment count of that type.
	''' </summary>
	Default Friend ReadOnly Property count(ByVal type As SegmentType) As Integer
		Get
			Return GetSegments(type).Count
		End Get
	End Property
#End Region
	
#Region "Clear Methods"
	Friend Sub [clear]()
		_xSegments.Clear()
		_ySegments.Clear()
		_referenceYSegments.Clear()
		_correctedXSegments.Clear()
		_correctedYSegments.Clear()
		_correctedReferenceYSegments.Clear()
	End Sub
#End Region
	
#Region "Add Segment Methods"
	Friend Sub Add(ByVal segment() As Single, ByVal type As SegmentType)
		GetSegments(type).Add(segment)
	End Sub
#End Region
	
#Region "Constructor (empty)"
	Friend Sub New()
		MyBase.New()
	End Sub
#End Region
	
#Region "Helper Methods"
	Private Function GetSegments(ByVal type As SegmentType) As ArrayList
		Select Case type
			Case SegmentType.xValues : Return _xSegments
			Case SegmentType.yValues : Return _ySegments
			Case SegmentType.referenceYValues : Return _referenceYSegments
			Case SegmentType.correctedXValues : Return _correctedXSegments
			Case SegmentType.correctedYValues : Return _correctedYSegments
			Case SegmentType.correctedReferenceYValues : Return _correctedReferenceYSegments
			Case Else : Return Nothing 'shouldn't occur
		End Select
	End Function
#End Region
End Class
