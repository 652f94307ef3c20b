Imports Solrato.Data.EvaluationDataManagement

''' <summary>
''' Implemented by AdjustmentSettings, where every property reads and writes one backing field with
''' no checks or side effects.
''' </summary>
Public Interface IAdjustmentSettings

    ''' <summary>
    ''' Returns the file and cycle of the given cycle as one string.
    ''' </summary>
    Function GetFileAndCycleNumber(ByVal cycle As CycleItem) As String
    Property SelectedCycleTypes() As CycleASP
    ''' <summary>
    ''' The list is an untyped ArrayList, so nothing here checks what callers put into it.
    ''' </summary>
    ReadOnly Property Cycles() As ArrayList
    ''' <summary>
    ''' The six Blank settings that follow are stored apart from this flag, so they can hold values
    ''' while it is False.
    ''' </summary>
    Property BlankSubtractionEnabled() As Boolean
    Property BlankSubtractionType() As BlankSubtractionType
    Property BlankSubtractionMode() As BlankSubtractionMode
    Property BlankType() As BlankType
    Property BlankSample() As String
    Property BlankSubCycleName() As String
    Property BlankSubCurveName() As String
    Property XAdjustmentType() As SensorgramAdjustmentType
    Property XInjectionName() As String
    Property XInjectionEvent() As InjectionEventType
    Property XReportPointName() As String
    Property YAdjustmentType() As SensorgramAdjustmentType
    Property YInjectionName() As String
    Property YInjectionEvent() As InjectionEventType
    Property YReportPointName() As String
    Property Y2AdjustmentType() As SensorgramAdjustmentType
    Property Y2InjectionName() As String
    Property Y2InjectionEvent() As InjectionEventType
    Property Y2ReportPointName() As String
End Interface

Public Interface ICycleIsIncluded

    ''' <summary>
    ''' Takes the file and cycle numbers as two integers: the same pair that GetFileAndCycleNumber
    ''' joins into a "file-cycle" label.
    ''' </summary>
    Function IsCycleIncluded(ByVal fileNumber As Integer, ByVal cycleNumber As Integer) As Boolean

End Interface

Public Interface IVerifyItemName
    ''' <summary>
    ''' silent defaults to False when the argument is omitted.
    ''' </summary>
    Function VerifyItemName(ByVal name As String, Optional ByVal silent As Boolean = False) As Boolean
End Interface
