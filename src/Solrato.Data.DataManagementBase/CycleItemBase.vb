''' ----------------------------------------------------------------------------
''' Project	: DataManager
''' Class	: CycleItemBase
''' 
''' ----------------------------------------------------------------------------
''' <summary>
''' Base class for the CycleItem. It should be used to enforce
''' a programmatical interface between the DataManager and the CycleItem.
''' </summary>
''' ----------------------------------------------------------------------------
Public MustInherit Class CycleItemBase
    Implements System.IDisposable
    Implements System.IComparable

#Region "Private Members"
    ''' <summary>Holds cycle number.</summary>
    Protected _cycleNumber As Integer

    ''' <summary>Holds window items.</summary>
    Protected _windows As WindowItemCollectionBase = Nothing

    ''' <summary>Holds cycle event items.</summary>
    Protected _cycleEvents As CycleEventItemCollectionBase = Nothing

    ''' <summary>Reference to the DataManager.</summary>
    Protected _dataManager As DataManagerBase

    ''' <summary>
    ''' These keys end with "=", the same key=value form that GetSaveStream writes elsewhere in this
    ''' namespace.
    ''' </summary>
    Private Const CYCLE_INCLUDED As String = "Included="
    Private Const CYCLE_READONLY As String = "ReadOnly="
    Private Const CYCLE_TYPE As String = "CycleType="
    Private Const CYCLE_SENSORGRAM_CAPTION As String = "SensorgramCaption="
    Private Const CYCLE_SENSORGRAM_TITLE As String = "SensorgramTitle="
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Creates a CycleItem instance.
    ''' </summary>
    ''' <param name="dataManager">Reference to DataManager.</param>
    ''' <param name="cycleNumber">Cycle number.</param>
    Protected Sub New(ByVal dataManager As DataManagerBase, ByVal cycleNumber As Integer)
        MyBase.New()
        _dataManager = dataManager
        _cycleNumber = cycleNumber
        ' Both collections stay Nothing until a derived class assigns them, so Windows and
        ' CycleEvents can return Nothing on a fresh cycle.
        _cycleEvents = Nothing
        _windows = Nothing
    End Sub
#End Region

#Region "Public Properties"
    ''' <summary>
    ''' Cycle number.
    ''' </summary>
    Public ReadOnly Property CycleNumber() As Integer
        Get
            Return _cycleNumber
        End Get
    End Property

    ''' <summary>
    ''' Cycle name.
    ''' </summary>
    Public ReadOnly Property Name() As String
        Get
            ' The name is the cycle number as decimal text. For example, cycle 12 gives "12".
            Return _cycleNumber.ToString
        End Get
    End Property

    ''' <summary>
    ''' Reference to the DataManager object.
    ''' </summary>
    Public ReadOnly Property DataManager() As DataManagerBase
        Get
            Return _dataManager
        End Get
    End Property

    ''' <summary>
    ''' Gets the cycle events.
    ''' </summary>
    Public ReadOnly Property CycleEvents() As CycleEventItemCollectionBase
        Get
            Return _cycleEvents
        End Get
    End Property

    ''' <summary>
    ''' Gets the cycle windows.
    ''' </summary>
    Public ReadOnly Property Windows() As WindowItemCollectionBase
        Get
            Return _windows
        End Get
    End Property

    ''' <summary>
    ''' Returns a KEY with which this object can be identified. Usually the CycleNumber.
    ''' </summary>
    Public Overridable ReadOnly Property Key() As String
        Get
            ' Collections index cycles by this key. With the default, two cycles with the same
            ' number have equal keys and cannot share one keyed collection.
            Return Name
        End Get
    End Property
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Returns the name of the cycle object as string.
    ''' </summary>
    ''' <returns>string representation of cycle object.</returns>
    Public Overrides Function ToString() As String
        Return Name
    End Function
#End Region

#Region "Interface Implementation"

#Region "IComparable"

    ''' <summary>
    ''' Compares CycleItem objects.
    ''' </summary>
    ''' <param name="obj">object to be compared to.</param>
    Public Overridable Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        ' A non-cycle argument throws InvalidCastException. Nothing throws NullReferenceException
        ' on the next line.
        Dim siblingCycle As CycleItemBase = CType(obj, CycleItemBase)
        ' Orders cycles by ascending number. The sorted list in CycleItemCollectionBase relies on
        ' this order.
        Return CycleNumber.CompareTo(siblingCycle.CycleNumber)
    End Function

#End Region

#Region "IDisposable Support"
    ''' <summary>
    ''' Protected so derived Dispose overrides can check whether cleanup already ran.
    ''' </summary>
    Protected disposedValue As Boolean = False		' To detect redundant calls

    ''' <summary>
    ''' This code added by Visual Basic to correctly implement the disposable pattern.
    ''' </summary>
    ''' <param name="disposing">Indicates whether the object is being disposed.</param>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' A second call does nothing, because the flag is set even when disposing is False.
        If Not Me.disposedValue Then
            If disposing Then
                ' The cycle owns its windows and events, so it disposes them. It only drops the
                ' reference to the DataManager, which disposes the cycle collection itself.
                If _windows IsNot Nothing Then
                    _windows.Dispose()
                    _windows = Nothing
                End If

                If _cycleEvents IsNot Nothing Then
                    _cycleEvents.Dispose()
                    _cycleEvents = Nothing
                End If

                ' The reference to the DataManager.
                _dataManager = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' This code added by Visual Basic to correctly implement the disposable pattern.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean)
        ' above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region
End Class
