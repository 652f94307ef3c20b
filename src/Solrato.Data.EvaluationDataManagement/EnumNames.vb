Imports System.Reflection

''' <summary>
''' The text of an enum value as it is shown or written. Where several names share a value
''' (CycleASP.Sample, SampleCycle, MultipleRmax, ...; CurveType.Active, ActiveSensorgramm) the
''' first declared one is given; Enum.ToString may give any of them.
''' </summary>
Public Module EnumNames

    Public Function FirstDeclaredName(ByVal value As [Enum]) As String
        For Each field As FieldInfo In value.GetType().GetFields(BindingFlags.Public Or BindingFlags.Static)
            If field.GetValue(Nothing).Equals(value) Then Return field.Name
        Next
        ' A value with no name of its own (a combination of flags) keeps its ToString text.
        Return value.ToString()
    End Function

End Module
