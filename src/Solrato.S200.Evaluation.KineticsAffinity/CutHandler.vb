' Applies and records horizontal cuts on kinetic curves, each stored as a text entry of the form
' "name;name:from:to". Entries sit on a stack, oldest at the bottom, and the handler keeps each
' entry's curve names. Cut() re-applies the whole stack oldest first and drops entries that no
' longer match a curve. CutAndPush and SetCutsFromArray add new entries. GetCutsAsArray and
' CopyCutsFromArray turn the stack into an array and back, both in oldest-first order, so the two
' round-trip.
Option Strict On

Public Class CutHandler
    Private ReadOnly _curves As IEnumerable(Of KinCurveItem)
    Private _cuts As Stack(Of String)

    Friend Sub New(ByVal curves As IEnumerable(Of KinCurveItem))
        _curves = curves
        _cuts = New Stack(Of String)
    End Sub

    Friend Sub New(ByVal curves As IEnumerable(Of KinCurveItem), ByVal copyCutsFrom As CutHandler)
        _curves = curves
        ' Enumerating a stack yields the top first, so reversing it before building the new stack
        ' keeps the same top and order as the source.
        _cuts = New Stack(Of String)(copyCutsFrom._cuts.Reverse)
    End Sub


    ''' <summary>
    ''' Returns the live stack, not a copy, so changes made by callers affect later calls to Cut().
    ''' </summary>
    Friend Property CutStack() As Stack(Of String)
        Get
            Return _cuts
        End Get
        Set(ByVal value As Stack(Of String))
            _cuts = value
        End Set
    End Property

    Friend ReadOnly Property CutsExist() As Boolean
        Get
            Return _cuts.Count > 0
        End Get
    End Property

    Friend Function Cut() As Boolean
        Dim strings As New List(Of String)
        If _cuts.Count = 0 Then Return False
        Do While _cuts.Count > 0
            strings.Add(_cuts.Pop)
        Loop
        Dim i As Integer
        Dim cutString As String
        Dim cutNewString As String
        ' Walking the popped list backwards reapplies the cuts oldest first and rebuilds the
        ' stack in its original order, leaving out entries that match no curve.
        For i = strings.Count - 1 To 0 Step -1
            cutString = strings.Item(i)
            cutNewString = Cut(cutString)
            If cutNewString IsNot Nothing Then _cuts.Push(cutNewString)
        Next
        Return True
    End Function

    ''' <summary>
    ''' The entry is pushed even if none of its names matched a curve; only a later Cut() drops it.
    ''' </summary>
    Friend Sub CutAndPush(ByVal cutString As String)
        Cut(cutString)
        _cuts.Push(cutString)
    End Sub

    ''' <summary>
    ''' The stack is cleared first, so a null or empty array leaves it empty and returns False.
    ''' </summary>
    Friend Function Cut(ByVal templateCuts As String()) As Boolean
        _cuts.Clear()
        Return SetCutsFromArray(templateCuts)
    End Function

    ''' <summary>
    ''' Popping yields newest first; walking the popped list backwards fills the array oldest first
    ''' and pushes each entry back. Example: with A, B, C pushed in that order, the list is [C,B,A]
    ''' and the result is [A,B,C], with the stack restored. An empty stack gives a zero-length
    ''' array.
    ''' </summary>
    Friend Function GetCutsAsArray() As String()
        Dim cutArray(_cuts.Count - 1) As String
        Dim cutstring As String
        Dim _cutsArrayList As New ArrayList
        Do While _cuts.Count > 0
            _cutsArrayList.Add(_cuts.Pop)
        Loop
        For i = _cutsArrayList.Count - 1 To 0 Step -1
            cutstring = CType(_cutsArrayList(i), String)
            cutArray(_cutsArrayList.Count - 1 - i) = cutstring
            _cuts.Push(cutstring)
        Next
        Return cutArray
    End Function

    Friend Function SetCutsFromArray(ByVal cuts As String()) As Boolean
        If Not CopyCutsFromArray(cuts) Then Return False
        Return Cut()
    End Function

    Friend Function CopyCutsFromArray(ByVal cuts As String()) As Boolean
        If cuts Is Nothing Then Return False
        If cuts.Length = 0 Then Return False
        For Each Cut As String In cuts
            _cuts.Push(Cut)
        Next
        Return True
    End Function

    ''' <summary>
    ''' Fewer than two colons makes parts(1) or parts(2) throw IndexOutOfRangeException. Val reads
    ''' the leading number with a period decimal separator.
    ''' </summary>
    Private Function Cut(ByVal cutString As String) As String
        Dim CutNewString As New Text.StringBuilder("")
        Dim parts As String() = cutString.Split(":"c)
        Dim cycleNames As String() = parts(0).Split(";"c)
        Dim cutFrom As Double = Val(parts(1))
        Dim cutTo As Double = Val(parts(2))
        Dim curve As KinCurveItem
        For Each cycleName As String In cycleNames
            ' Only the first curve with a matching CycleName is cut for each name.
            curve = _curves.FirstOrDefault(Function(c) c.CycleName = cycleName)
            If curve Is Nothing Then Continue For
            curve.XCut(cutFrom, cutTo)
            CutNewString.Append(cycleName)
            CutNewString.Append(";"c)
        Next
        If CutNewString.Length > 0 Then
            CutNewString = CutNewString.Remove(CutNewString.Length - 1, 1)
        End If
        If CutNewString.Length = 0 Then Return Nothing
        ' The bounds are copied as the original text, not reformatted. Example: for
        ' "C1;C9:10.5:20" with only C1 present, C1 gets XCut(10.5, 20) and the result is
        ' "C1:10.5:20". If no name matches, the result is Nothing.
        Return CutNewString.ToString & ":" & parts(1) & ":" & parts(2)
    End Function
End Class
