' Wraps a SampleDictionaryInfo behind a smaller set of lookups for temperatures, curve types,
' sample names and curve names, turning some results into string arrays for display. It also
' implements IVerifyItemName by forwarding to an injected service, so the facade can be handed to
' code that expects a name verifier. Both dependencies are settable properties that each call
' reads at that moment, so replacing either one changes every later result.
Imports System.Collections.Generic
Imports System.Linq
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.S200.Evaluation.Shared

''' <summary>A proxy (aka facade) for providing a simplified interface to the SampleDictionaryInfo</summary>
Class ScreeningDataProviderFacade
    Implements IVerifyItemName

    ''' <summary>
    ''' No null check is made here, so a missing dependency only fails when a method first uses it.
    ''' </summary>
    Friend Sub New(ByVal sampleDictionaryInfo As SampleDictionaryInfo, ByVal verifyEvaluationItemNameService As IVerifyItemName)
        Me.SampleDictionaryInfo = sampleDictionaryInfo
        Me.VerifyEvaluationItemNameService = verifyEvaluationItemNameService
    End Sub

    Friend Property SampleDictionaryInfo() As SampleDictionaryInfo
    Friend Property VerifyEvaluationItemNameService() As IVerifyItemName

    Public Function GetTemperatures(Optional ByVal fileNumber As Integer? = Nothing, _
                                    Optional ByVal curveNames As String() = Nothing, _
                                    Optional ByVal ligandName As String = Nothing, _
                                    Optional ByVal curveType As CurveType? = Nothing) As String()
        ' The optional filters are passed through unchanged, and each returned temperature is
        ' converted to text with Convert.ToString.
        Return SampleDictionaryInfo.GetTemperatures(fileNumber, curveNames, ligandName, curveType).Select(Function(p) Convert.ToString(p)).ToArray()
    End Function

    Public Function GetCurveTypes() As String()
        ' Sorting happens on the curve type values before conversion, so the strings follow the
        ' values' own ordering, which may not be alphabetical.
        Return SampleDictionaryInfo.GetCurveTypes().OrderBy(Function(q) q).Select(Function(p) p.ToString()).ToArray()
    End Function

    Public Function GetSampleNames(ByVal multipleRmax As Boolean, _
                                   ByVal curveNames As String(), _
                                   Optional ByVal fileNumber As Integer? = Nothing, _
                                   Optional ByVal temperature As Integer? = Nothing, _
                                   Optional ByVal ligandName As String = Nothing, _
                                   Optional ByVal curveType As CurveType? = Nothing) _
                                   As IEnumerable(Of SampleItem)
        Dim sampleNames As IEnumerable(Of SampleItem)
        ' The two lookups take the same filters in different orders (curveNames first for multiple
        ' Rmax, fourth otherwise), so any new argument must match each signature.
        If multipleRmax Then
            sampleNames = SampleDictionaryInfo.GetSampleNamesMultipleRmax(curveNames, fileNumber, temperature, ligandName, curveType)
        Else
            sampleNames = SampleDictionaryInfo.GetSampleNames(fileNumber, temperature, ligandName, curveNames, curveType)
        End If
        Return sampleNames
    End Function

    Public Function GetCurveNames(Optional ByVal fileNumber As Integer? = Nothing, _
                                  Optional ByVal temperature As Integer? = Nothing, _
                                  Optional ByVal ligandName As String = Nothing, _
                                  Optional ByVal curveType As CurveType? = Nothing _
                                  ) As String()
        ' Unlike GetTemperatures, the result is returned as it comes back, and the fourth argument
        ' is always Nothing, so no curve-name filter is applied here.
        Return SampleDictionaryInfo.GetCurveNames(fileNumber, temperature, ligandName, Nothing, curveType)
    End Function

    ''' <summary>
    ''' The silent flag is forwarded unchanged, so the injected service alone decides how a rejected
    ''' name is reported.
    ''' </summary>
    Public Function VerifyItemName(ByVal name As String, Optional ByVal silent As Boolean = False) As Boolean Implements IVerifyItemName.VerifyItemName
        Return VerifyEvaluationItemNameService.VerifyItemName(name, silent)
    End Function
End Class
