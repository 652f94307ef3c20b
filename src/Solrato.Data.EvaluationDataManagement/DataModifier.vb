Imports Solrato.Data.DataManagementBase

''' <summary> The DataModifier class provides the functionality
''' to modify a custom Evaluation data. 
''' The manager provides properties, methods and events for
''' supporting the evalution file data modification.
''' </summary>
''' <remarks>
''' Data modifier therefore can be created from an evalution manager.
''' </remarks>
Public Class DataModifier
    ''' <summary>
    ''' Shared with subclasses, which call MakeDirty on it after each edit.
    ''' </summary>
    Protected _data As EvaluationDataManager


    Friend Sub New(ByVal data As EvaluationDataManager)
        _data = data
    End Sub

    ''' <summary>
    ''' Set the cycle to be included or excluded 
    ''' </summary>
    ''' <param name="fileNumber">The valid fileNumber</param>
    ''' <param name="cycleNumber">The valid cycleNumber</param>
    ''' <param name="newIncludeState">new include state</param>
    Public Sub SetCycleIncludeState(ByVal fileNumber As Integer, ByVal cycleNumber As Integer, ByVal newIncludeState As Boolean)

        'Search this file for a cycle with a cycle number that matches the cycleNumber parameter.
        Dim DataManager As DataManagerItem = _data.DataManagers.Item(fileNumber)
        ' Both lookups assume the file and cycle numbers exist; they are not checked here.
        Dim Cycle As CycleItem = DataManager.Cycles.Item(cycleNumber)
        ' The state is set before the event is raised, so handlers already read the new
        ' IsIncluded value. The event carries the cycle's own file number.
        Cycle.SetIncludeState(newIncludeState)
        'Raise cycle include changed events
        _data.RaiseCycleIncludeStateChanged(Cycle.FileNumber, Cycle.CycleNumber, newIncludeState)
        _data.MakeDirty()
    End Sub

    ''' <summary>
    ''' Delete the curve from cycle
    ''' </summary>
    ''' <param name="curve"></param>
    Public Sub DeleteCurve(ByVal curve As CurveItem)
        curve.Cycle.Curves.Remove(curve.Name)
    End Sub

    ''' <summary>
    ''' Create a new curve from a template curve 
    ''' </summary>
    ''' <param name="templateCurve">The original and template curve</param>
    ''' <param name="newCurveName">The new curve's name</param>
    ''' <param name="newCurveType">The new curve's type</param>
    ''' <param name="xArray">The new curve's x array</param>
    ''' <param name="yArray">The new curve's Y array</param>
    ''' <remarks>
    ''' The new curve inherits the below properties from template curve
    ''' Sample Contents
    ''' Ligand Contents
    ''' Velocity
    ''' Record Time
    ''' Time Offset
    ''' </remarks>
    Public Sub CreateCurve(ByVal templateCurve As CurveItem, ByVal newCurveName As String, ByVal newCurveType As CurveType, ByVal xArray() As Single, ByVal yArray() As Single)
        ' Names are unique only within the template's cycle. The check comes before cloning,
        ' so a duplicate name adds nothing.
        If templateCurve.Cycle.Curves.ContainsKey(newCurveName) Then
            Throw New DataManagementException(DataManagementExceptionType.CurveNameAlreadyExistsInCollection)
        End If
        ' The clone keeps the template's metadata; only the name, type and arrays are
        ' replaced.
        Dim newc As CurveItem = templateCurve.Clone
        newc.SetCurveName(newCurveName)
        newc.SetType(newCurveType)
        newc.SetArrays(xArray, yArray)
        templateCurve.Cycle.Curves.Add(newc)
    End Sub

    ''' <summary>
    ''' Create a new segmented curve from a curve
    ''' </summary>
    ''' <param name="templateCurve">The original curve</param>
    ''' <param name="newCurveName">The new curve's name</param>
    ''' <param name="newCurveType">The new curve's type</param>
    ''' <param name="xOffset">X offset of a segment</param>
    ''' <param name="deltaX">DeltaX of the new segment</param>
    ''' <param name="yArray">Y array of the new curve</param>
    ''' <remarks>
    ''' The segmented curve inherits the below properties from template curve
    ''' Sample Contents
    ''' Ligand Contents
    ''' Velocity
    ''' Record Time
    ''' Time Offset
    ''' </remarks>
    Public Sub CreateSegmentedCurve(ByVal templateCurve As CurveItem, ByVal newCurveName As String, ByVal newCurveType As CurveType, ByVal xOffset As Double, ByVal deltaX As Double, ByVal yArray() As Single)
        ' This is not a clone, because the segmented type is fixed at construction. That is
        ' why metadata and time correction values are copied one by one below.
        Dim newCurve As New CurveItem(templateCurve.Window, BDataCurveType.SegmentedCurve)
        If templateCurve.Cycle.Curves.ContainsKey(newCurveName) Then
            Throw New DataManagementException(DataManagementExceptionType.CurveNameAlreadyExistsInCollection)
        End If
        templateCurve.CopyMetaDataTo(newCurve)
        newCurve.SetCurveName(newCurveName)
        newCurve.SetType(newCurveType)
        ' Without this, the segment would lose the template's time correction.
        newCurve.CopyTimeCorrectionValues(templateCurve)
        newCurve.AddSegmentArray(xOffset, deltaX, yArray)
        templateCurve.Cycle.Curves.Add(newCurve)
    End Sub

    ''' <summary>
    ''' Create a curve with the reference curve subtracted from the original
    ''' </summary>
    ''' <param name="templateCurve">The original curve</param>
    ''' <param name="newCurveName">The new curve's name</param>
    ''' <param name="newCurveType">The new curve's type</param>
    ''' <param name="refCurve">The reference curve</param>
    ''' <param name="xArray">The X array for then new curve</param>
    ''' <param name="yArray">The Y array for then new curve</param>
    ''' <remarks>
    ''' The new curve inherits the below properties from template curve
    ''' Sample Contents
    ''' Ligand Contents
    ''' Velocity
    ''' Record Time
    ''' Time Offset
    ''' </remarks>
    Public Sub CreateReferenceSubtractedCurve(ByVal templateCurve As CurveItem, ByVal newCurveName As String, ByVal newCurveType As CurveType, ByVal refCurve As CurveItem, ByVal xArray() As Single, ByVal yArray() As Single)
        ' Same uniqueness rule as CreateCurve: the name is checked against the template
        ' cycle's curves before any change.
        If templateCurve.Cycle.Curves.ContainsKey(newCurveName) Then
            Throw New DataManagementException(DataManagementExceptionType.CurveNameAlreadyExistsInCollection)
        End If
        Dim diffCurve As CurveItem = templateCurve.Clone
        diffCurve.SetCurveName(newCurveName)
        diffCurve.SetType(newCurveType)
        diffCurve.SetArrays(xArray, yArray)
        templateCurve.Cycle.Curves.Add(diffCurve)
        ' Subtraction runs after Add, so if it throws, the new curve stays in the collection
        ' with the unsubtracted arrays.
        diffCurve.ReferenceSubtraction(refCurve)
    End Sub

    Public Sub UpdateListOfCurveNames()
        _data.UpdateListOfCurveNames()
    End Sub


End Class
