Option Explicit On
Option Strict On

Imports Solrato.Data.DataManagementBase

''' <summary>
''' Represents a collection of curves.
''' </summary>
''' <remarks></remarks>
Public Class CurveItemCollection
  Inherits CurveItemCollectionBase

  ''' <summary>
  ''' Reads curves until dRFGetRunCrv reports end of file; other negative results throw. The
  ''' returned curveIndex, not the loop counter, selects the curve in the data header.
  ''' </summary>
  Friend Sub OpenResultFile(ByVal window As WindowItem, ByVal resultBlockHandle As Integer, ByVal runIndex As Integer)

    Dim res As Integer                            'Stores the return value
    Dim curveIndex As Integer                        'Index of the curve in the data header      
    Dim curveItem As CurveItem

    Dim loopIdx As Integer = 0
    Do
      res = Bdata2.dRFGetRunCrv(resultBlockHandle, runIndex, loopIdx, curveIndex)
      If res < 0 Then
        If res = CType(BDataError.EndOfFile, BDataError) Then
          Exit Do  'No more curves, exits the loop
        ElseIf res <> 0 Then
          Throw New BDataException(res, "dRFGetRunCrv")
        End If
      End If

      curveItem = New CurveItem(window)
      curveItem.OpenResultFile(resultBlockHandle, curveIndex)
      Me.Add(curveItem)
      loopIdx += 1
    Loop

  End Sub

  ''' <summary>
  ''' Curves are stored as "_Curve 1", "_Curve 2" and so on, in collection order. The readers stop
  ''' at the first missing number, so numbering must run from 1 without gaps.
  ''' </summary>
  Friend Sub SaveEvaluationFile(ByVal storageHandle As Integer)
    'Creates a storage unit for every curve
    Dim idx As Integer = 1          'Stores the index
    Dim res As Integer             'Stores the return value
    Dim handle As Integer           'Stores the Current Curve Storage Handle
    Dim curveItem As CurveItem

    For Each curveItem In MyBase._curves.Values
      'Creates the storage unit
      handle = Bdata2.dStgOpen(storageHandle, "_Curve " & idx.ToString, 3)       'Opens the storage
      If handle = 0 Then
        'Catches errors from storage unit
        Throw New BDataException(Bdata2.dGetLastErr, "dStgOpen")
      End If
      ' The storage is closed even when saving the curve throws.
      Try
        curveItem.SaveEvaluationFile(handle)
      Finally
        Bdata2.dStgClose(handle)                           'Closes the storage
      End Try

      idx += 1

    Next

  End Sub

  ''' <summary>
  ''' Reads "_Curve n" units from 1 upward until one is not found; any other open failure throws.
  ''' Each unit is closed even if reading it fails.
  ''' </summary>
  Friend Sub OpenEvaluationFile(ByVal window As WindowItem, ByVal storageHandle As Integer)
    Dim handle As Integer           'Stores the Current Curve Storage Handle
    Dim idx As Integer = 1          'Stores the index
    Dim curveItem As CurveItem     'Curve Temp
    Do
      'Opens the storage unit
      handle = Bdata2.dStgOpen(storageHandle, "_Curve " & idx.ToString, 0)
      If (handle = 0) Then
        If Bdata2.dGetLastErr = CType(BDataError.StorageUnitNotFound, BDataError) Then
          'All curves have been read
          Exit Do
        Else
          'Catches all other errors
          Throw New BDataException(Bdata2.dGetLastErr, "dStgOpen")
        End If
      End If
      Try
        curveItem = New CurveItem(window)
        curveItem.OpenEvaluationFile(handle)
        Add(curveItem)
      Finally
        Bdata2.dStgClose(handle)
      End Try
      idx += 1
    Loop

  End Sub

  ''' <summary>
  ''' Same unit layout and stop rule as OpenEvaluationFile.
  ''' </summary>
  Friend Sub OpenEvaluationOldT100File(ByVal window As WindowItem, ByVal storageHandle As Integer)
    Dim handle As Integer           'Stores the Current Curve Storage Handle
    Dim idx As Integer = 1          'Stores the index
    Dim curveItem As CurveItem     'Curve Temp
    Do
      'Opens the storage unit
      handle = Bdata2.dStgOpen(storageHandle, "_Curve " & idx.ToString, 0)
      If (handle = 0) Then
        If Bdata2.dGetLastErr = CType(BDataError.StorageUnitNotFound, BDataError) Then
          'All curves have been read
          Exit Do
        Else
          'Catches all other errors
          Throw New BDataException(Bdata2.dGetLastErr, "dStgOpen")
        End If
      End If
      Try
        curveItem = New CurveItem(window)
        curveItem.OpenEvaluationOldT100File(handle)
        Add(curveItem)
      Finally
        Bdata2.dStgClose(handle)
      End Try
      idx += 1
    Loop

  End Sub

  Public Shadows Function Item(ByVal curveName As String) As CurveItem

    Return DirectCast(MyBase.ItemNoException(curveName), CurveItem)

  End Function

  ''' <summary>
  ''' Returns the entry at index 0, so the collection must not be empty.
  ''' </summary>
  Public ReadOnly Property AnyCurve() As CurveItem

    Get
      Return DirectCast(Me._curves.GetByIndex(0), CurveItem)
    End Get

  End Property

  Friend Shadows Sub Remove(ByVal curveName As String)
    MyBase.Remove(curveName)
  End Sub

  Friend Shadows Sub Add(ByVal curve As CurveItem)
    MyBase.Add(curve)
  End Sub

End Class
