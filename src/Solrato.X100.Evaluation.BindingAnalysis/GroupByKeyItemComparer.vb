''' <summary>
''' Two keys are equal when their curve, file, cycle, report point and sample name, joined with tabs
''' and lower-cased, give the same string. Because GetHashCode hashes that same string, equal keys
''' always hash alike. Matching ignores case, so curves "A" and "a" are treated as one key.
''' </summary>
Friend Class GroupByKeyItemComparer
    Implements IEqualityComparer(Of GroupByKeyItem)

    Public Overloads Function GetHashCode(ByVal obj As GroupByKeyItem) As Integer Implements IEqualityComparer(Of GroupByKeyItem).GetHashCode
        Return GetDescriptionString(obj).GetHashCode()
    End Function

    Public Overloads Function Equals(ByVal x As GroupByKeyItem, ByVal y As GroupByKeyItem) As Boolean Implements IEqualityComparer(Of GroupByKeyItem).Equals
        Return GetDescriptionString(x) = GetDescriptionString(y)
    End Function

    Private Function GetDescriptionString(ByVal obj As GroupByKeyItem) As String
        Return (obj.Curve & vbTab & obj.File.ToString() & vbTab & obj.Cycle.ToString() & vbTab & obj.ReportPoint & vbTab & obj.SampleName).ToLower()
    End Function
End Class
