Imports AxBchartLib
Imports BchartLib
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.XmlManagement


''' <summary>
''' The solvent correction curves of one cycle that share one reference curve: one
''' SolventCorrectionCurveItem for each reference-subtracted curve of the cycle.
''' </summary>
Friend Class CommonCycleItem

    ''' <summary>
    ''' The owning reference entry. TotalNumberOfIncludedCurves passes through to it, so that count
    ''' covers every cycle of the reference and not just this one.
    ''' </summary>
    Private _commonReference As CommonReferenceItem
    ''' <summary>
    ''' Given to each SolventCorrectionCurveItem built here, and the source of this cycle's file
    ''' number, cycle number and name.
    ''' </summary>
    Private _referenceCurve As CurveItem
    Private _color As Color
    ''' <summary>
    ''' Holds only curves that reported Valid when added. Every lookup below walks it in the order
    ''' the curves were added.
    ''' </summary>
    Private _curves As New ArrayList ' of type SolventCorrectionCurveItem


    Friend Sub New(ByVal commonReference As CommonReferenceItem, ByVal referenceCurve As CurveItem, ByVal curveColor As Color)
        _commonReference = commonReference
        _referenceCurve = referenceCurve
        _color = curveColor
    End Sub


    Friend ReadOnly Property ReferenceCurve() As CurveItem
        Get
            Return _referenceCurve
        End Get
    End Property


    Friend ReadOnly Property CycleName() As String
        Get
            ' File number 3 and cycle name "A" give "3-A". SaveAsXML writes this string, and
            ' CommonReferenceItem.LoadFromXML matches saved cycles by it.
            Return _referenceCurve.Cycle.FileNumber.ToString + "-" + _referenceCurve.Cycle.Name
        End Get
    End Property


    Friend ReadOnly Property FileIndex() As Integer
        Get
            Return _referenceCurve.Cycle.FileNumber
        End Get
    End Property


    Friend ReadOnly Property CycleNumber() As Integer
        Get
            Return _referenceCurve.Cycle.CycleNumber
        End Get
    End Property


    Friend ReadOnly Property Color() As Color
        Get
            Return _color
        End Get
    End Property


    Friend ReadOnly Property IntegerColor() As Integer
        Get
            ' VB's RGB packs the channels as R + G*256 + B*65536, so pure red gives 255. This
            ' packed form is the integer colour the chart calls take.
            Return RGB(_color.R, _color.G, _color.B)
        End Get
    End Property


    Friend ReadOnly Property SolventCorrectionCurves() As ArrayList
        Get
            ' The list itself is returned, not a copy, so
            ' CommonReferenceItem.SolventCorrectionCurves and other callers see later additions.
            Return _curves
        End Get
    End Property


    ''' <summary>
    ''' Only a curve with enough solvent report points and a successful fit is kept.
    ''' </summary>
    Friend Sub AddReferenceSubtractedCurve(ByVal referenceSubtractedCurve As CurveItem, ByVal includedMarkerStyle As psMarkerStyle, ByVal excludedMarkerStyle As psMarkerStyle)
        ' Every curve of this cycle is measured against the same reference curve. The included and
        ' excluded marker styles are passed on to the curve item.
        Dim curve As New SolventCorrectionCurveItem(Me, _referenceCurve, referenceSubtractedCurve, includedMarkerStyle, excludedMarkerStyle)
        If curve.Valid Then _curves.Add(curve)
    End Sub


    ''' <summary>
    ''' Counted over all cycles of the common reference, so the last included curve of a name
    ''' cannot be excluded.
    ''' </summary>
    Friend Function TotalNumberOfIncludedCurves(ByVal curveName As String) As Integer
        Return _commonReference.TotalNumberOfIncludedCurves(curveName)
    End Function


    Friend Function NumberOfIncludedCurves(ByVal curveName As String) As Integer
        Dim count As Integer = 0
        For Each curve As SolventCorrectionCurveItem In _curves
            ' Counts only this cycle. With two included curves named "X" and one excluded, the
            ' result is 2.
            If curve.CurveName = curveName And curve.Included Then count += 1
        Next
        Return count
    End Function


    Friend Function GetSolventCorrectionCurve(ByVal curveId As Integer) As SolventCorrectionCurveItem
        For Each curve As SolventCorrectionCurveItem In _curves
            ' The first curve with a matching id is returned. Nothing when none matches.
            If curve.Id = curveId Then Return curve
        Next
        Return Nothing
    End Function


    Friend Function GetSolventCorrectionCurve(ByVal curveName As String) As SolventCorrectionCurveItem
        For Each curve As SolventCorrectionCurveItem In _curves
            ' Used by LoadFromXML to find a saved curve again. Returns the first match in list
            ' order.
            If curve.CurveName = curveName Then Return curve
        Next
        Return Nothing
    End Function


    Friend Function SaveAsXML() As XmlSection
        ' Writes a cycle element that carries the cycle name, with a curves element holding one
        ' child section per kept curve. LoadFromXML reads this same layout.
        Dim section As New XmlSection("<" & SECTION_CYCLE & "></" & SECTION_CYCLE & ">")
        section.AddAttribute(ATTRIBUTE_CYCLE_NAME, CycleName)
        Dim curvesSection As New XmlSection("<" & SECTION_CURVES & "></" & SECTION_CURVES & ">")
        For Each curve As SolventCorrectionCurveItem In _curves
            curvesSection.AddChildSection(curve.SaveAsXML())
        Next
        section.AddChildSection(curvesSection)
        Return section
    End Function


    ''' <summary>
    ''' Saved curves that this cycle no longer has are skipped.
    ''' </summary>
    Friend Sub LoadFromXML(ByVal section As XmlSection)
        Dim curve As SolventCorrectionCurveItem
        For Each curveNode As System.Xml.XmlNode In section.GetSection(SECTION_CURVES).GetChildNodes
            ' Curves are found again by their saved name, not their id.
            curve = GetSolventCorrectionCurve(curveNode.Attributes(ATTRIBUTE_CURVE_NAME).Value)
            If curve IsNot Nothing Then curve.LoadFromXML(New XmlSection(curveNode))
        Next
    End Sub

End Class
