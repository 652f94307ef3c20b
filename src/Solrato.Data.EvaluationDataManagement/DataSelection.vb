''' <summary>
''' Collects filter criteria: file numbers, cycles, curve names, report points and injections are
''' kept as duplicate-free lists, while cycle ASPs and curve types are bit flags combined with Or.
''' An empty list or a zero flag means everything in that category is selected, which the
''' All…Selected properties report. Internal code reads the criteria through the Friend properties,
''' which return copies so the stored selection cannot be changed through them.
''' </summary>
Public Class DataSelection
    Private _fileNumbers As New List(Of Integer)
    Private _cycleIds As New List(Of CycleId)
    ''' <summary>
    ''' Bits only accumulate. For example, adding members whose values are 1 and 4 leaves 5; only
    ''' Clear resets the flags.
    ''' </summary>
    Private _cycleASPs As Integer ' Flag, where bit set = ASP selected
    Private _curveNames As New List(Of String)
    Private _curveTypes As Integer  ' Flag, where bit set = type selected
    Private _reportPointNames As New List(Of String)
    Private _injectionNames As New List(Of String)

    Public Sub AddFileNumber(ByVal fileNumber As Integer)
        ' Duplicates are ignored, so adding file 2 twice keeps one entry.
        If Not _fileNumbers.Contains(fileNumber) Then _fileNumbers.Add(fileNumber)
    End Sub

    Public Sub AddCycle(ByVal fileNumber As Integer, ByVal cycleNumber As Integer)
        Dim cy As New CycleId(fileNumber, cycleNumber)
        Me.AddCycle(cy)
    End Sub

    Public Sub AddCycle(ByVal cyId As CycleId)
        ' Duplicate detection relies on CycleId's own equality through Contains.
        If Not _cycleIds.Contains(cyId) Then _cycleIds.Add(cyId)
    End Sub

    Public Sub AddCycleASP(ByVal cycleASP As CycleASP)
        _cycleASPs = _cycleASPs Or cycleASP
    End Sub

    Public Sub AddCurve(ByVal curveName As String)
        If Not _curveNames.Contains(curveName) Then _curveNames.Add(curveName)
    End Sub

    ''' <summary>
    ''' Each name goes through the single-name overload, so repeats within the list are dropped too.
    ''' </summary>
    Public Sub AddCurve(ByVal curveNames As List(Of String))
        For Each curveName As String In curveNames
            AddCurve(curveName)
        Next
    End Sub

    Public Sub AddCurveType(ByVal curveType As CurveType)
        _curveTypes = _curveTypes Or curveType
    End Sub

    Public Sub AddReportPoint(ByVal reportPointName As String)
        If Not _reportPointNames.Contains(reportPointName) Then _reportPointNames.Add(reportPointName)
    End Sub

    Public Sub AddInjection(ByVal injectionName As String)
        If Not _injectionNames.Contains(injectionName) Then _injectionNames.Add(injectionName)
    End Sub

    Public ReadOnly Property AllSelected() As Boolean
        Get
            ' True only when no list has entries and no cycle ASP bit is set; curve types are not
            ' part of this test.
            If _fileNumbers.Count <> 0 _
                Or _cycleIds.Count <> 0 _
                Or _curveNames.Count <> 0 _
                Or _reportPointNames.Count <> 0 _
                Or _injectionNames.Count <> 0 _
                Or _cycleASPs <> 0 Then
                Return False
            End If
            Return True
        End Get
    End Property

    Public ReadOnly Property AllFileNumbersSelected() As Boolean
        Get
            Return (_fileNumbers.Count = 0)
        End Get
    End Property

    Public ReadOnly Property AllCyclesSelected() As Boolean
        Get
            Return (_cycleIds.Count = 0)
        End Get
    End Property

    Public ReadOnly Property AllCurvesSelected() As Boolean
        Get
            Return (_curveNames.Count = 0)
        End Get
    End Property

    Public ReadOnly Property AllReportPointsSelected() As Boolean
        Get
            Return (_reportPointNames.Count = 0)
        End Get
    End Property

    Public ReadOnly Property AllInjectionsSelected() As Boolean
        Get
            Return (_injectionNames.Count = 0)
        End Get
    End Property

    Public ReadOnly Property AllCycleASPsSelected() As Boolean
        Get
            Return (_cycleASPs = 0)
        End Get
    End Property

    ' The following should not be used outside EvaluationDataManager,
    ' use corresponding Add method instead
    Friend ReadOnly Property FileNumbers() As List(Of Integer)
        Get
            ' Returns a copy, so caller edits do not reach the selection.
            Return New List(Of Integer)(_fileNumbers.ToArray)
        End Get
    End Property

    Friend ReadOnly Property CycleIds() As List(Of CycleId)
        Get
            Dim cycleIdList As New List(Of CycleId)
            For Each cy As CycleId In _cycleIds
                ' Each id is cloned, so callers cannot alter the stored ids.
                cycleIdList.Add(cy.Clone)
            Next
            Return cycleIdList
        End Get
    End Property

    Friend ReadOnly Property CycleASPs() As Integer
        Get
            Return _cycleASPs
        End Get
    End Property

    Friend ReadOnly Property CurveNames() As List(Of String)
        Get
            Return New List(Of String)(_curveNames.ToArray)
        End Get
    End Property

    Friend ReadOnly Property CurveTypes() As Integer
        Get
            Return _curveTypes
        End Get
    End Property

    Friend ReadOnly Property ReportPointNames() As List(Of String)
        Get
            Return New List(Of String)(_reportPointNames.ToArray)
        End Get
    End Property

    Friend ReadOnly Property InjectionNames() As List(Of String)
        Get
            Return New List(Of String)(_injectionNames.ToArray)
        End Get
    End Property

    ''' <summary>
    ''' Resets every criterion except file numbers, which keep their entries after Clear.
    ''' </summary>
    Public Sub Clear()
        _cycleIds.Clear()
        _cycleASPs = 0
        _curveNames.Clear()
        _curveTypes = 0
        _reportPointNames.Clear()
        _injectionNames.Clear()
    End Sub

End Class
