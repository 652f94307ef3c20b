Imports System.Runtime.InteropServices

Friend Class Handle
  Implements IDisposable

  ''' <summary>
  ''' Wraps an existing handle. Free and Dispose release it with GlobalFree, so it must come from
  ''' GlobalAlloc.
  ''' </summary>
  Public Sub New(ByVal handle As Integer, ByVal noPts As Integer, ByVal type As DataType)
    _handle = handle
    _type = type
    _noPts = noPts
  End Sub

  Public Sub New(ByVal singleArray() As Single)
    ' Moveable memory returns a handle, not an address, so the block is locked to get a pointer
    ' for the copy and then unlocked. At 4 bytes per Single, 10 values take 40 bytes. An empty
    ' array throws at singleArray(0) before anything is allocated.
    _handle = GlobalAlloc(GMEM_MOVEABLE, Marshal.SizeOf(singleArray(0)) * singleArray.Length)
    Marshal.Copy(singleArray, 0, GlobalLock(_handle), singleArray.Length)
    GlobalUnlock(_handle)
    _type = DataType.BDT_FLT
    _noPts = singleArray.Length
  End Sub

  Public Sub New(ByVal doubleArray() As Double)
    _handle = GlobalAlloc(GMEM_MOVEABLE, Marshal.SizeOf(doubleArray(0)) * doubleArray.Length)
    Marshal.Copy(doubleArray, 0, GlobalLock(_handle), doubleArray.Length)
    GlobalUnlock(_handle)
    _type = DataType.BDT_DBL
    _noPts = doubleArray.Length
  End Sub

  Private _handle As Integer
  Private _noPts As Integer
  Private _type As DataType

  Public Function ToDoubleArray() As Double()
    ' The type tag set at construction decides which conversion is allowed.
    If _type <> DataType.BDT_DBL Then
      Throw New MethodAccessException("Invalid data type.")
    End If

    Dim hptr As IntPtr = GlobalLock(_handle)
    ' After Free the stored handle is 0, for which GlobalLock returns null, so this check also
    ' stops reads after release.
    If hptr = IntPtr.Zero Then
      Throw New Exception("Invalid handle.")
    End If

    Dim data(_noPts - 1) As Double
    Marshal.Copy(hptr, data, 0, _noPts)
    GlobalUnlock(_handle)

    Return data
  End Function

  Public Function ToSingleArray() As Single()
    If _type <> DataType.BDT_FLT Then
      Throw New MethodAccessException("Invalid data type.")
    End If

    Dim hptr As IntPtr = GlobalLock(_handle)
    If hptr = IntPtr.Zero Then
      Throw New Exception("Invalid handle.")
    End If

    Dim data(_noPts - 1) As Single
    Marshal.Copy(hptr, data, 0, _noPts)
    GlobalUnlock(_handle)
    Return data
  End Function

  Public ReadOnly Property HandleValue() As Integer
    Get
      Return _handle
    End Get
  End Property

  ''' <summary>
  ''' The conversions copy this many elements, so this value must not exceed the count the block
  ''' holds.
  ''' </summary>
  Public Property NoPoints() As Integer
    Get
      Return _noPts
    End Get
    Set(ByVal value As Integer)
      _noPts = value
    End Set
  End Property

  Public ReadOnly Property Type() As DataType
    Get
      Return _type
    End Get
  End Property

  Public Sub Free()
    If Me._handle <> 0 Then
      GlobalFree(_handle)
      ' Zeroing the handle makes later calls to Free or Dispose do nothing.
      _handle = 0
    End If
  End Sub

  Public Sub Dispose() Implements System.IDisposable.Dispose
    Free()
  End Sub

  Private Const GMEM_MOVEABLE As Integer = &H2
  Private Declare Function GlobalAlloc Lib "kernel32" (ByVal uFlags As Integer, ByVal dwBytes As Integer) As Integer
  Private Declare Function GlobalFree Lib "kernel32" (ByVal hMem As Integer) As Integer
  Private Declare Function GlobalLock Lib "kernel32" (ByVal hMem As Integer) As IntPtr
  Private Declare Function GlobalUnlock Lib "kernel32" (ByVal hMem As Integer) As IntPtr
End Class
