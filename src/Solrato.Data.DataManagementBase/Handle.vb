Imports System.Runtime.InteropServices

''' ----------------------------------------------------------------------------
''' <summary>
''' Handle class holds information about a memory block.
''' </summary>
''' ----------------------------------------------------------------------------
Public Class Handle
    Implements IDisposable

#Region "Private members"

    ''' <summary>
    ''' Holds the memory handle.
    ''' </summary>
    Private _handle As Integer

    ''' <summary>
    ''' Holds the number of points.
    ''' </summary>
    Private _noPts As Integer

    ''' <summary>
    ''' Defines the type of the data stored in the memory.
    ''' </summary>
    Private _type As HandleType

#End Region

#Region "Constructor"
    ''' <summary>
    ''' Creates an instance of type Handle.
    ''' </summary>
    ''' <param name="handle">Handle.</param>
    ''' <param name="noPts">Number of points.</param>
    ''' <param name="type">Handle data type.</param>
    Public Sub New(ByVal handle As Integer, ByVal noPts As Integer, ByVal type As HandleType)
        ' Adopts a handle from the caller. Free and Dispose later release it with
        ' GlobalFree.
        _handle = handle
        _type = type
        _noPts = noPts
    End Sub

    ''' <summary>
    ''' Creates an instance the class Handle with the specific type of Single. 
    ''' </summary>
    ''' <param name="singleArray">Single array.</param>
    Public Sub New(ByVal singleArray() As Single)
        Dim handlePtr As IntPtr
        Dim handle As Integer

        ' Four bytes per Single, so 100 values need 400 bytes. An empty array throws
        ' IndexOutOfRangeException on singleArray(0), and Nothing throws NullReferenceException.
        handle = GlobalAlloc(GMEM_MOVEABLE, Marshal.SizeOf(singleArray(0)) * singleArray.Length)
        handlePtr = GlobalLock(handle)
        Marshal.Copy(singleArray, 0, handlePtr, singleArray.Length)
        GlobalUnlock(handle)

        _handle = handle
        _type = HandleType.BDT_FLT
        _noPts = singleArray.Length
    End Sub

    ''' <summary>
    ''' Creates an instance the class Handle with the specific type of Double. 
    ''' </summary>
    ''' <param name="doubleArray">Double array.</param>
    Public Sub New(ByVal doubleArray() As Double)
        Dim handlePtr As IntPtr
        Dim handle As Integer

        ' Eight bytes per Double, so 100 values need 800 bytes. An empty array throws
        ' IndexOutOfRangeException on doubleArray(0).
        handle = GlobalAlloc(GMEM_MOVEABLE, Marshal.SizeOf(doubleArray(0)) * doubleArray.Length)
        handlePtr = GlobalLock(handle)
        Marshal.Copy(doubleArray, 0, handlePtr, doubleArray.Length)
        GlobalUnlock(handle)

        _handle = handle
        _type = HandleType.BDT_DBL
        _noPts = doubleArray.Length
    End Sub
#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Returns the data values of the handle as a double array.
    ''' </summary>
    Public Function ToDoubleArray() As Double()
        Dim ptr As IntPtr
        Dim doubleArray() As Double

        ' The stored type must match, so a Single block cannot be read as Double.
        If _type <> HandleType.BDT_DBL Then
            Throw New MethodAccessException("Invalid data type.")
        End If

        ptr = GlobalLock(_handle)

        ' A zero pointer means the lock failed, for example after Free has set the handle to 0.
        If ptr = IntPtr.Zero Then
            Throw New Exception("Invalid handle.")
        End If

        ' Copies _noPts elements. NoPoints must not exceed the number of values in the block. Zero
        ' gives an empty array.
        ReDim doubleArray(_noPts - 1)

        Marshal.Copy(ptr, doubleArray, 0, _noPts)

        GlobalUnlock(_handle)

        Return doubleArray
    End Function

    ''' <summary>
    ''' Returns the data values of the handle as a single array.
    ''' </summary>
    Public Function ToSingleArray() As Single()
        Dim ptr As IntPtr
        Dim singleArray() As Single

        ' The stored type must match, so a Double block cannot be read as Single.
        If _type <> HandleType.BDT_FLT Then
            Throw New MethodAccessException("Invalid data type.")
        End If

        ptr = GlobalLock(_handle)

        If ptr = IntPtr.Zero Then
            Throw New Exception("Invalid handle.")
        End If

        ' Copies _noPts elements. NoPoints must not exceed the number of values in the block.
        ReDim singleArray(_noPts - 1)

        Marshal.Copy(ptr, singleArray, 0, _noPts)

        GlobalUnlock(_handle)

        Return singleArray
    End Function
#End Region

#Region "Properties"
    ''' <summary>
    ''' Gets the internal handle.
    ''' </summary>
    Public ReadOnly Property Handle() As Integer
        Get
            Return _handle
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the number of points in the handle.
    ''' </summary>
    Public Property NoPoints() As Integer
        Get
            Return _noPts
        End Get
        Set(ByVal Value As Integer)
            ' Changes only how many values the To...Array methods copy. The memory block is not
            ' resized.
            _noPts = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets the type of the handle.
    ''' </summary>
    Public ReadOnly Property Type() As HandleType
        Get
            Return _type
        End Get
    End Property

#End Region

#Region "IDisposable Support"

    ''' <summary>
    ''' Frees the handle.
    ''' </summary>
    Public Sub Free()
        ' Zero marks a handle already freed or never held, so a repeated Free does nothing.
        If _handle <> 0 Then
            GlobalFree(_handle)
            _handle = 0
        End If
    End Sub


    ''' <summary>
    ''' Disposes the handle.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' There is no finalizer, so the memory is released only through Dispose or Free.
        Free()
    End Sub

#End Region


#Region "DLL functions"

    Private Const GMEM_MOVEABLE As Integer = &H2
    Private Declare Function GlobalAlloc Lib "kernel32" (ByVal uFlags As Integer, ByVal dwBytes As Integer) As Integer
    Private Declare Function GlobalFree Lib "kernel32" (ByVal hMem As Integer) As Integer

    ''' <summary>
    ''' Locks a global memory object and returns a pointer to the first
    ''' byte of the object's memory block.
    ''' </summary>
    ''' <param name="hMem">
    ''' Type: HGLOBAL
    ''' Handle to the global memory object. This handle is
    ''' returned by either the GlobalAlloc or GlobalReAlloc function.</param>
    ''' <returns> If the function succeeds, the return value is a pointer to the
    ''' first byte of the memory block.</returns>
    Private Declare Function GlobalLock Lib "kernel32" ( _
                                              ByVal hMem As Integer) _
                                            As IntPtr

    ''' <summary>
    ''' Decrements the lock count associated with a memory object that was
    ''' allocated with GMEM_MOVEABLE. This function has no effect on memory
    ''' objects allocated with GMEM_FIXED.
    ''' </summary>
    ''' <param name="hMem">
    ''' Type: HGLOBAL
    ''' Handle to the global memory object. This handle is
    ''' returned by either the GlobalAlloc or GlobalReAlloc function.</param>
    ''' <returns> If the memory object is still locked after decrementing the 
    ''' lock count, the return value is a nonzero value.
    ''' If the memory object is unlocked after decrementing the lock count, 
    ''' the function returns zero and GetLastError returns NO_ERROR.
    ''' If the function fails, the return value is zero and GetLastError returns
    ''' a value other than NO_ERROR.</returns>
    Private Declare Function GlobalUnlock Lib "kernel32" ( _
                                              ByVal hMem As Integer) _
                                            As IntPtr
#End Region


End Class
