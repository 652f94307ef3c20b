''' <summary>
''' Colours kinetic curves by the rank of their molar concentration at index 0. The constructors
''' collect the distinct concentrations within the given scope and sort them in ascending order.
''' Each curve then gets KineticsAffinity.GetColor of its concentration's position in that list. For
''' example, concentrations 5, 1, 5, 2 rank as 1→0, 2→1, 5→2. Ranking across all curve sets gives
''' equal concentrations the same colour in every set.
''' </summary>
Friend Class CurveColorSettings
	Private ReadOnly _concentrations As Double()

	Private Sub New(ByVal curveSets As IEnumerable(Of CurveSetItem))
		_concentrations = (From curveSet As CurveSetItem In curveSets _
										   From sampleSubSet As SampleSubSetItem In curveSet _
										   From curve As KinCurveItem In sampleSubSet _
										   Select curve.GetMolarConcentration(0)).Distinct().OrderBy(Function(conc) conc).ToArray()
	End Sub

	Private Sub New(ByVal sampleSubSet As SampleSubSetItem)
		_concentrations = (From curve As KinCurveItem In sampleSubSet _
				 Select curve.GetMolarConcentration(0)).Distinct().OrderBy(Function(conc) conc).ToArray()
	End Sub

	Public Shared Sub ColorByConc(ByVal curveSets As IEnumerable(Of CurveSetItem))
		Dim settings As New CurveColorSettings(curveSets)

		For Each curveSet As CurveSetItem In curveSets
			For Each sampleSubSet As Object In curveSet
				settings.ColorByConcPrivate(DirectCast(sampleSubSet, SampleSubSetItem))
			Next
		Next
	End Sub

	Public Shared Sub ColorByConc(ByVal sampleSubSet As SampleSubSetItem)
		Dim settings As New CurveColorSettings(sampleSubSet)
		settings.ColorByConcPrivate(sampleSubSet)
	End Sub

	Private Sub ColorByConcPrivate(ByVal sampleSubSet As SampleSubSetItem)
		For Each curve As KinCurveItem In sampleSubSet
			curve.Color = KineticsAffinity.GetColor(Array.IndexOf(Me._concentrations, curve.GetMolarConcentration(0)))
		Next
	End Sub
End Class
