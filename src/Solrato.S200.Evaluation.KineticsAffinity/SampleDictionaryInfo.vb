' Builds a set of sample keys and answers selection queries on it, so callers can fill selection
' lists one step at a time. Each key holds a file number, sample name, temperature, ligand name
' and curve name. Keys come either from the caller or from the private shared CreateKeys, which
' reads concentration-series, baseline and manual-injection curves through the DataReader. The
' first region narrows the keys by exact curve, ligand and sample matches. The screening methods
' all go through BuildScreeningSetupQuery, whose optional filters are then projected to distinct,
' ordered names, temperatures or sample items, and the DataReader maps curve names to CurveType
' wherever type ordering or filtering is needed.
Imports Solrato.Data.DataManagementBase
Imports Solrato.Data.EvaluationDataManagement

Friend Class SampleDictionaryInfo
    ''' <summary>
    ''' After construction this is used only to map a curve name to its CurveType, in
    ''' GetUniqueCurveNames, GetCurveTypes and the curve-type filter of BuildScreeningSetupQuery.
    ''' </summary>
    Private ReadOnly _dataReader As DataReader
    ''' <summary>
    ''' Every query reads this key collection, and nothing in this class changes it after
    ''' construction. When the first constructor receives Nothing, BuildScreeningSetupQuery answers
    ''' with an empty list.
    ''' </summary>
    Private ReadOnly _sampleDictionaryKeys As ICollection(Of SampleDictionaryKey)

    ''' <summary>
    ''' Stores the caller's collection reference as given, so later changes made to that collection
    ''' show up in every query.
    ''' </summary>
    Public Sub New(ByVal dataReader As DataReader, ByVal sampleDictionaryKeys As ICollection(Of SampleDictionaryKey))
        Me._dataReader = dataReader
        Me._sampleDictionaryKeys = sampleDictionaryKeys
    End Sub

    ''' <summary>
    ''' Reads the keys from the data reader once, here; later queries never go back to the reader
    ''' for keys.
    ''' </summary>
    Public Sub New(ByVal dataReader As DataReader)
        Me._dataReader = dataReader
        Me._sampleDictionaryKeys = SampleDictionaryInfo.CreateKeys(dataReader)
    End Sub

#Region "standard selection, conc series"
    ''' <summary>
    ''' Get unique Curve names
    ''' </summary>
    ''' <returns>string list</returns>
    Public Function GetUniqueCurveNames() As String()
        ' Buckets distinct curve names by CurveType so they can be emitted one type at a time;
        ' each inner dictionary serves as a set, mapping a name to itself.
        Dim ht As New Dictionary(Of CurveType, Dictionary(Of String, String))
        Dim curveNameHt As Dictionary(Of String, String) = Nothing
        Dim ct As CurveType

        For Each sampleDictionaryItem As SampleDictionaryKey In Me._sampleDictionaryKeys
            ct = Me._dataReader.GetCurveTypeFromCurveName(sampleDictionaryItem.CurveName)
            If Not ht.TryGetValue(ct, curveNameHt) Then
                curveNameHt = New Dictionary(Of String, String)
                ht.Add(ct, curveNameHt)
            End If

            ' The same curve name can appear in many keys, one per sample, temperature or ligand,
            ' so it is added only once.
            If Not curveNameHt.ContainsKey(sampleDictionaryItem.CurveName) Then
                curveNameHt.Add(sampleDictionaryItem.CurveName, sampleDictionaryItem.CurveName)
            End If
        Next

        Dim allCurveNames As New List(Of String)

        ' Sets the output order: concentration-series names first, then baseline, then manual
        ' injection, each block sorted on its own, and any other type is left out. Example: keys
        ' for curves "B2" (baseline), "C9" and "C1" (concentration) give C1, C9, B2.
        Dim curvetypes As CurveType() = New CurveType() {Solrato.Data.EvaluationDataManagement.CurveType.ConcentrationSeries, Solrato.Data.EvaluationDataManagement.CurveType.BaseLine, Solrato.Data.EvaluationDataManagement.CurveType.ManualInjectionSeries}

        For Each curvetype As CurveType In curvetypes
            If ht.TryGetValue(curvetype, curveNameHt) Then
                Dim curveNames As New List(Of String)(curveNameHt.Keys())
                curveNames.Sort()
                allCurveNames.AddRange(curveNames.ToArray())
            End If
        Next

        Return allCurveNames.ToArray()
    End Function

    ''' <summary>
    ''' Returns all uniqe LigandNames
    ''' </summary>
    ''' <param name="curveName">curveName</param>
    ''' <returns>string list</returns>
    Public Function GetUniqueLigandNames(ByVal curveName As String) As String()
        ' Dictionary used as a set of ligand names. Only keys with exactly this curve name count,
        ' and no match gives an empty array.
        Dim ht As New Dictionary(Of String, String)
        Dim allligands As New List(Of String)

        For Each sampleDictionaryItem As SampleDictionaryKey In Me._sampleDictionaryKeys
            If sampleDictionaryItem.CurveName = curveName Then
                If Not ht.ContainsKey(sampleDictionaryItem.LigandName) Then
                    ht.Add(sampleDictionaryItem.LigandName, sampleDictionaryItem.LigandName)
                End If
            End If
        Next

        allligands.AddRange(ht.Keys())
        allligands.Sort()

        Return allligands.ToArray()
    End Function

    ''' <summary>
    ''' Returns all uniqe SampleNames
    ''' </summary>
    ''' <param name="curveName">curveName</param>
    ''' <param name="ligandName">ligandName</param>
    ''' <returns>string list</returns>
    Public Function GetUniqueSampleNames(ByVal curveName As String, ByVal ligandName As String) As String()
        'curve with multiple injection
        Dim ht As New Dictionary(Of String, String)
        ' Collects the distinct sample names among keys matching both the curve and the ligand,
        ' returned sorted.
        Dim allSamples As New List(Of String)

        For Each sampleDictionaryItem As SampleDictionaryKey In Me._sampleDictionaryKeys
            If sampleDictionaryItem.CurveName = curveName AndAlso sampleDictionaryItem.LigandName = ligandName Then
                If Not ht.ContainsKey(sampleDictionaryItem.SampleName) Then
                    ht.Add(sampleDictionaryItem.SampleName, sampleDictionaryItem.SampleName)
                End If
            End If
        Next

        allSamples.AddRange(ht.Keys())
        allSamples.Sort()

        Return allSamples.ToArray()
    End Function

    ''' <summary>
    ''' Returns all uniqe temperatures
    ''' </summary>
    ''' <param name="curveName">curveName</param>
    ''' <param name="ligandName">ligandName</param>
    ''' <param name="sampleName">sampleName</param>
    ''' <returns>integer list</returns>
    Public Function GetUniqueTemperatures(ByVal curveName As String, ByVal ligandName As String, ByVal sampleName As String) As Integer()
        'curve with multiple injection
        Dim htTemperatures As New Dictionary(Of Integer, Integer)
        Dim allTemperatures As New List(Of Integer)

        For Each sampleDictionaryItem As SampleDictionaryKey In Me._sampleDictionaryKeys
            ' All three names must match. The distinct temperatures come back in ascending numeric
            ' order, so matches at 37, 25 and 25 give 25, 37.
            If sampleDictionaryItem.CurveName = curveName AndAlso sampleDictionaryItem.LigandName = ligandName AndAlso sampleDictionaryItem.SampleName = sampleName Then
                If Not htTemperatures.ContainsKey(sampleDictionaryItem.Temperature) Then
                    htTemperatures.Add(sampleDictionaryItem.Temperature, sampleDictionaryItem.Temperature)
                End If
            End If
        Next

        allTemperatures.AddRange(htTemperatures.Keys())
        allTemperatures.Sort()

        Return allTemperatures.ToArray()
    End Function
#End Region


#Region "screening setup"

    ''' <summary>
    ''' performs a selection based on parameters
    ''' </summary>
    ''' <param name="fileNumber">fileNumber search parameter</param>
    ''' <param name="temperature">temperature search parameter</param>
    ''' <param name="curveNames">curveNames search parameter</param>
    ''' <param name="ligandName">ligandName search parameter</param>
    ''' <param name="curveType">curveType search parameter</param>
    ''' <returns>SampleDictionaryKey items</returns>
    Public Function BuildScreeningSetupQuery(Optional ByVal fileNumber As Integer? = Nothing, Optional ByVal temperature As Integer? = Nothing, Optional ByVal curveNames() As String = Nothing, Optional ByVal ligandName As String = Nothing, Optional ByVal curveType As CurveType? = Nothing) As IEnumerable(Of SampleDictionaryKey)
        ' A fresh empty list is returned whenever the keys are missing or any filter leaves
        ' nothing, so callers never get Nothing back.
        Dim emptyList As New List(Of SampleDictionaryKey)

        If Me._sampleDictionaryKeys Is Nothing Then
            Return emptyList
        End If

        ' With no filter given, the stored collection itself is returned, not a copy.
        Dim tmpList As IEnumerable(Of SampleDictionaryKey) = Me._sampleDictionaryKeys

        If tmpList Is Nothing Or Not tmpList.Any() Then
            Return emptyList
        End If

        ' The filters run in this order, each narrowing the previous result, and a Nothing
        ' argument skips its filter. Each ToList materialises the result, so later filters do not
        ' re-run earlier lambdas.
        If fileNumber.HasValue Then

            tmpList = tmpList.Where(Function(p) p.FileNumber = fileNumber.Value).ToList()

            If tmpList Is Nothing Or Not tmpList.Any() Then
                Return emptyList
            End If

        End If

        If temperature.HasValue Then

            tmpList = tmpList.Where(Function(p) p.Temperature = temperature.Value).ToList()

            If tmpList Is Nothing Or Not tmpList.Any() Then
                Return emptyList
            End If

        End If

        ' Keeps keys whose curve name is in the given array, so an empty array matches nothing and
        ' returns the empty list.
        If curveNames IsNot Nothing Then

            tmpList = tmpList.Where(Function(p) curveNames.Contains(p.CurveName)).ToList()

            If tmpList Is Nothing Or Not tmpList.Any() Then
                Return emptyList
            End If

        End If

        If curveType.HasValue AndAlso curveType.HasValue Then

            ' Asks the data reader for the curve type of each remaining key, so this filter makes
            ' one reader call per key.
            tmpList = tmpList.Where(Function(p) Me._dataReader.GetCurveTypeFromCurveName(p.CurveName) = curveType.Value).ToList()

            If tmpList Is Nothing Or Not tmpList.Any() Then
                Return emptyList
            End If

        End If

        ' In Visual Basic, comparing a string with Nothing treats Nothing as an empty string, so
        ' both Nothing and "" skip the ligand filter.
        If ligandName <> Nothing Then
            tmpList = tmpList.Where(Function(p) p.LigandName = ligandName).ToList()

            If tmpList Is Nothing Or Not tmpList.Any() Then
                Return emptyList
            End If
        End If

        Return tmpList
    End Function

    ''' <summary>
    ''' performs a selection based on parameters for multiple RmaxKeys (each RmaxKey has more than one CurveName combination)
    ''' </summary>
    ''' <param name="fileNumber">fileNumber search parameter</param>
    ''' <param name="temperature">temperature search parameter</param>
    ''' <param name="curveNames">curveNames search parameter</param>
    ''' <param name="ligandName">ligandName search parameter</param>
    ''' <param name="curveType">curveType search parameter</param>
    ''' <returns>SampleDictionaryKey items</returns>
    Public Function BuildScreeningSetupQueryMultipleRmax(ByVal curveNames() As String, Optional ByVal fileNumber As Integer? = Nothing, Optional ByVal temperature As Integer? = Nothing, Optional ByVal ligandName As String = Nothing, Optional ByVal curveType As CurveType? = Nothing) As IEnumerable(Of SampleMultipleRmaxKey)
        ' curveNames is passed on as a filter here and is used again below as the number of keys a
        ' sample must reach.
        Dim tmp As IEnumerable(Of SampleDictionaryKey) = BuildScreeningSetupQuery(fileNumber, temperature, curveNames, ligandName, curveType)

        ' Groups the filtered keys per sample by blanking the curve name in the group key, which
        ' relies on SampleDictionaryKey equality. A group survives only if it holds one key per
        ' requested curve: with curveNames {"A","B"}, a sample with keys for A and B forms a group
        ' of two and is kept, while a sample with only A is dropped.
        Dim tmpGrouped As IEnumerable(Of IGrouping(Of SampleDictionaryKey, SampleDictionaryKey)) = tmp.GroupBy(Function(k) New SampleDictionaryKey(k.FileNumber, k.SampleName, k.Temperature, k.LigandName, String.Empty)).
            Where(Function(k) k.Count() = curveNames.Count())
        ' Each surviving group becomes one key that carries all of its curve names as a
        ' CurveNameCombination, and the HashSet merges equal results.
        Return New HashSet(Of SampleMultipleRmaxKey)(tmpGrouped.Select(Function(k) New SampleMultipleRmaxKey(k.Key.FileNumber, k.Key.SampleName, k.Key.Temperature, k.Key.LigandName, New CurveNameCombination(k.Select(Function(c) c.CurveName)))))
    End Function

    ''' <summary>
    ''' Get unique ligand names
    ''' </summary>
    ''' <param name="fileNumber">fileNumber search parameter</param>
    ''' <param name="temperature">temperature search parameter</param>
    ''' <param name="curveNames">curveNames search parameter</param>
    ''' <returns></returns>
    Public Function GetLigandNames(Optional ByVal fileNumber As Integer? = Nothing, Optional ByVal temperature As Integer? = Nothing, Optional ByVal curveNames() As String = Nothing) As String()
        Dim tmp = BuildScreeningSetupQuery(fileNumber, temperature, curveNames, Nothing, Nothing)

        ' Distinct ligand names among the matches, in ascending order.
        Return (From r In tmp.Select(Function(p) p.LigandName) Distinct Order By r).ToArray()
    End Function

    ''' <summary>
    ''' Get unique temperatures
    ''' </summary>
    ''' <param name="fileNumber">fileNumber search parameter</param>
    ''' <param name="curveNames">curveNames search parameter</param>
    ''' <param name="ligandName">ligandName search parameter</param>
    ''' <param name="curveType">curveType search parameter</param>
    ''' <returns></returns>
    Public Function GetTemperatures(Optional ByVal fileNumber As Integer? = Nothing, Optional ByVal curveNames() As String = Nothing, Optional ByVal ligandName As String = Nothing, Optional ByVal curveType As CurveType? = Nothing) As Integer()
        ' No temperature filter is applied, since temperatures are what this method lists.
        Dim tmp = BuildScreeningSetupQuery(fileNumber, Nothing, curveNames, ligandName, curveType)

        Return (From r In tmp.Select(Function(p) p.Temperature) Distinct Order By r).ToArray()
    End Function

    ''' <summary>
    ''' Get unique curve names
    ''' </summary>
    ''' <param name="fileNumber">fileNumber search parameter</param>
    ''' <param name="temperature">temperature search parameter</param>
    ''' <param name="ligandName">ligandName search parameter</param>
    ''' <returns></returns>
    Public Function GetCurves(Optional ByVal fileNumber As Integer? = Nothing, Optional ByVal temperature As Integer? = Nothing, Optional ByVal ligandName As String = Nothing) As String()
        Dim tmp = BuildScreeningSetupQuery(fileNumber, temperature, Nothing, ligandName, Nothing)

        ' Longest names come first and ties go alphabetically, so "Regen01" precedes "Cyc1";
        ' GetCurveNames orders by length the other way round.
        Return (From r In tmp.Select(Function(p) p.CurveName) Distinct Order By r.Length Descending, r).ToArray()
    End Function

    ''' <summary>
    ''' Get unique curve types
    ''' </summary>
    ''' <returns></returns>
    Public Function GetCurveTypes() As IEnumerable(Of CurveType)
        ' Curve types come back in the order they first appear among the keys, unsorted, with one
        ' reader call per key.
        Dim currTp As CurveType
        Dim allCurveTypes As New List(Of CurveType)

        For Each sampleDictionaryItem As SampleDictionaryKey In Me._sampleDictionaryKeys
            currTp = Me._dataReader.GetCurveTypeFromCurveName(sampleDictionaryItem.CurveName)

            If Not allCurveTypes.Contains(currTp) Then
                allCurveTypes.Add(currTp)
            End If
        Next

        Return allCurveTypes
    End Function

    ''' <summary>
    ''' Get unique sample names
    ''' </summary>
    ''' <param name="fileNumber">fileNumber search parameter</param>
    ''' <param name="temperature">temperature search parameter</param>
    ''' <param name="ligandName">ligandName search parameter</param>
    ''' <param name="curveNames">curveNames search parameter</param>
    ''' <param name="curveType">curveType search parameter</param>
    ''' <returns></returns>
    Public Function GetSampleNames(Optional ByVal fileNumber As Integer? = Nothing, Optional ByVal temperature As Integer? = Nothing, Optional ByVal ligandName As String = Nothing, Optional ByVal curveNames() As String = Nothing, Optional ByVal curveType As CurveType? = Nothing) As IEnumerable(Of SampleItem)
        Dim tmp = BuildScreeningSetupQuery(fileNumber, temperature, curveNames, ligandName, curveType)
        ' One SampleItem per matching key, each with a single-name combination, so a sample
        ' matched by two curves yields two items.
        Dim tmpSampleItems As IEnumerable(Of SampleItem) = tmp.Select(Function(p) New SampleItem(p.FileNumber, p.SampleName, p.LigandName, New CurveNameCombination(New String() {p.CurveName})))

        ' The second OrderBy replaces the first as the primary sort. Because LINQ ordering is
        ' stable, items end up ordered by sample name and, within one name, by ligand name.
        Return tmpSampleItems.OrderBy(Function(s) s.LigandName).
            OrderBy(Function(s) s.SampleName).ToArray()
    End Function

    ''' <summary>
    ''' Get unique sample names for multiple Rmax keys (each RmaxKey has more than one CurveName combination)
    ''' </summary>
    ''' <param name="fileNumber">fileNumber search parameter</param>
    ''' <param name="temperature">temperature search parameter</param>
    ''' <param name="ligandName">ligandName search parameter</param>
    ''' <param name="curveType">curveType search parameter</param>
    ''' <returns></returns>
    Public Function GetSampleNamesMultipleRmax(ByVal curveNames() As String, Optional ByVal fileNumber As Integer? = Nothing, Optional ByVal temperature As Integer? = Nothing, Optional ByVal ligandName As String = Nothing, Optional ByVal curveType As CurveType? = Nothing) As IEnumerable(Of SampleItem)
        ' Unlike GetSampleNames, each item here stands for a whole sample whose keys covered every
        ' requested curve, and it carries that curve combination.
        Dim tmp = BuildScreeningSetupQueryMultipleRmax(curveNames, fileNumber, temperature, ligandName, curveType)
        Dim tmpSampleItems As IEnumerable(Of SampleItem) = tmp.Select(Function(p) New SampleItem(p.FileNumber, p.SampleName, p.LigandName, p.CurveNameCombination))

        ' Same resulting order as GetSampleNames: by sample name, with ties ordered by ligand
        ' name.
        Return tmpSampleItems.OrderBy(Function(s) s.LigandName).
            OrderBy(Function(s) s.SampleName).ToArray()
    End Function

    ''' <summary>
    ''' Get unique curve names
    ''' </summary>
    ''' <param name="fileNumber">fileNumber search parameter</param>
    ''' <param name="temperature">temperature search parameter</param>
    ''' <param name="ligandName">ligandName search parameter</param>
    ''' <param name="curveNames">curveNames search parameter</param>
    ''' <param name="curveType">curveType search parameter</param>
    ''' <returns></returns>
    Public Function GetCurveNames(Optional ByVal fileNumber As Integer? = Nothing, Optional ByVal temperature As Integer? = Nothing, Optional ByVal ligandName As String = Nothing, Optional ByVal curveNames() As String = Nothing, Optional ByVal curveType As CurveType? = Nothing) As String()
        ' All five filters are passed through unchanged; the result is the distinct curve names
        ' among the matching keys.
        Dim tmp = BuildScreeningSetupQuery(fileNumber, temperature, curveNames, ligandName, curveType)

        'need to show regeneration curves at the end on the list, assuming their names has more characters in them
        Return (From r In tmp.Select(Function(p) p.CurveName) Distinct Order By r.Length, r).ToArray()
    End Function


#End Region

    ''' <summary>
    ''' Gets a hash set of sampledictionary keys in a screening experiment to find out for the first
    ''' stage of a multiple rmax experiment.
    ''' </summary>
    ''' <param name="curveType">curveType</param>
    ''' <param name="temperature">temperature</param>
    ''' <param name="samples">samples</param>
    ''' <returns>hash set of keys</returns>
    Public Shared Function CreateKeys(ByVal curveType As CurveType, ByVal temperature As Integer, ByVal samples As ICollection(Of SampleItem)) As HashSet(Of SampleMultipleRmaxKey)
        ' Gives every sample the single supplied temperature while keeping its own curve
        ' combination; equal keys collapse in the HashSet.
        Return New HashSet(Of SampleMultipleRmaxKey)(samples.Select(Function(s) New SampleMultipleRmaxKey(s.FileNumber, s.SampleName, temperature, s.LigandName, s.CurveNameCombination)))
    End Function

    ''' <summary>
    ''' Selects curves of the MultipleRmax cycle ASP whose type is concentration series, baseline or
    ''' manual injection. It makes one key for each distinct combination of file number, sample
    ''' name, temperature, ligand name and curve name.
    ''' </summary>
    Private Shared Function CreateKeys(ByVal dataReader As DataReader) As HashSet(Of SampleDictionaryKey)
        Dim res As New HashSet(Of SampleDictionaryKey)

        Dim ds As New DataSelection()
        ds.AddCycleASP(CycleASP.MultipleRmax)
        ds.AddCurveType(CurveType.ConcentrationSeries)
        ds.AddCurveType(CurveType.BaseLine)
        ds.AddCurveType(CurveType.ManualInjectionSeries)

        For Each allCurves As CurveItem In dataReader.GetCurves(ds)
            Dim sampleName As String = SampleDictionaryInfo.GetSampleName(allCurves)

            ' Curves without a sample-name keyword produce no key.
            If String.IsNullOrEmpty(sampleName) Then
                Continue For
            End If

            Dim key As New SampleDictionaryKey(allCurves.Cycle.FileNumber,
                                               sampleName, allCurves.Temperature,
                                               Util.LigandName(allCurves),
                                               allCurves.Name)
            If Not res.Contains(key) Then
                res.Add(key)
            End If
        Next

        Return res
    End Function

    ''' <summary>
    ''' Creates keys for method SKR/RANHD
    ''' </summary>
    ''' <param name="dataReader">data reader</param>
    ''' <returns>sample multiple rmax keys</returns>
    Public Shared Function CreateKeysForMethod(ByVal dataReader As DataReader) As HashSet(Of SampleMultipleRmaxKey)
        Dim res As New HashSet(Of SampleMultipleRmaxKey)
        ' Reuses the private key builder, then narrows its keys to one curve type and one
        ' temperature.
        Dim qkeys As IEnumerable(Of SampleDictionaryKey) = SampleDictionaryInfo.CreateKeys(dataReader)

        ' No keys at all gives an empty set.
        If qkeys.Count() = 0 Then
            Return res
        End If

        'Precondition: all curvetypes in qkeys should be the same (either concentration, manual injections or baseline)
        Dim curveTypesInQkeys As IEnumerable(Of CurveType) = qkeys.Select(Function(k) dataReader.GetCurveTypeFromCurveName(k.CurveName)).Distinct().ToArray()
        Dim curveType As CurveType? = Nothing

        ' The first type in this priority list that is present wins. If baseline and
        ' manual-injection keys exist but no concentration-series keys, baseline is chosen and the
        ' manual-injection keys are ignored.
        Dim curveTypesToTry As CurveType() = New CurveType() {Solrato.Data.EvaluationDataManagement.CurveType.ConcentrationSeries, Solrato.Data.EvaluationDataManagement.CurveType.BaseLine, Solrato.Data.EvaluationDataManagement.CurveType.ManualInjectionSeries}

        For Each ct As CurveType In curveTypesToTry
            If curveTypesInQkeys.Contains(ct) Then
                curveType = ct
                Exit For
            End If
        Next

        ' Reached only when keys exist but none of them maps to one of the three listed types.
        If Not curveType.HasValue Then
            Return res
        End If

        Dim currentQkeys As IEnumerable(Of SampleDictionaryKey) = qkeys.Where(Function(k) dataReader.GetCurveTypeFromCurveName(k.CurveName) = curveType.Value).ToList

        If currentQkeys.Count() = 0 Then
            Return res
        End If

        'Precondition: temperatures should be the same (at the stage we get data)
        Dim bestTemperature As Integer = currentQkeys.GroupBy(Function(k) k.Temperature).
            OrderByDescending(Function(g) g.Count()).
            First().Key

        currentQkeys = currentQkeys.Where(Function(k) k.Temperature = bestTemperature)

        ' Each remaining key becomes a multiple-Rmax key with a one-name combination, and equal
        ' keys merge in the HashSet.
        Return New HashSet(Of SampleMultipleRmaxKey)(currentQkeys.Select(Function(k)
                                                                             Return New SampleMultipleRmaxKey(k.FileNumber,
                                                                                                              k.SampleName,
                                                                                                              k.Temperature,
                                                                                                              k.LigandName,
                                                                                                              New CurveNameCombination(New String() {k.CurveName}))
                                                                         End Function))
    End Function

    Private Shared Function GetSampleName(ByVal curve As CurveItem) As String
        ' Looks up the FIA_NAME keyword of the curve's first sample injection. Its value is the
        ' sample name, and when the keyword is absent the empty string returned makes CreateKeys
        ' skip the curve.
        Dim keyword As KeywordItem = curve.GetKeyword(KeywordType.FIA_NAME, curve.FirstSampleInjectionName)

        If keyword IsNot Nothing Then
            Return keyword.Value
        End If

        Return String.Empty
    End Function
End Class
