Imports System.Text

''' <summary>
''' This is the base class for a Window. A Window is a top-level container class that 
''' consists of all sensorgrams and other curves such as Temperature Curve on a 
''' particular channel within a cycle. If the number of windows in an Application 
''' Result data collection is just one (1), then this window is refereed to as the "Cycle."
''' </summary>
Public MustInherit Class WindowItemBase
    Implements IDisposable

#Region "Declarations"
    ''' <summary>
    ''' Sensorgram Caption key.
    ''' </summary>
    Private Const _SENSORGRAM_CAPTION As String = "Caption"

    ''' <summary>
    ''' Sensorgram Title Key.
    ''' </summary>
    Private Const _SENSORGRAM_TITLE As String = "Title"

    ''' <summary>
    ''' The counter used for the window within a cycle.  a cycle will have only 
    ''' one (1) window
    ''' </summary>
    Protected _windowNumber As Integer
    ''' <summary>
    ''' The window's curve collection
    ''' </summary>
    Protected _curveItems As CurveItemCollectionBase

    ''' <summary>
    ''' The sensorgram caption
    ''' </summary>
    Protected _sensorgramCaption As String

    ''' <summary>
    ''' The sensorgram title
    ''' </summary>
    Protected _windowTitle As String

    ''' <summary>
    ''' The cycle that the window belongs to
    ''' </summary>
    Protected _cycle As CycleItemBase

    ''' <summary>
    ''' The axis array
    ''' </summary>
    Protected _axisArray As AxisItemBase()
#End Region

#Region "Protected Constructors"
    ''' <summary>
    ''' Constructor.
    ''' </summary>
    ''' <param name="cycle">The cycle</param>
    ''' <param name="windowNumber">The window number (1 based).</param>
    ''' <remarks></remarks>
    Protected Sub New(ByVal cycle As CycleItemBase, ByVal windowNumber As Integer)
        _cycle = cycle
        _windowNumber = windowNumber
        ' The base class never assigns the curve collection or the axis array. Curves returns
        ' Nothing until a derived class sets it, and GetSaveStream needs _axisArray to be
        ' assigned.
        _curveItems = Nothing
        ' These start as empty strings because GetSaveStream calls Trim on both. A caption or
        ' title of Nothing would throw there.
        _sensorgramCaption = ""
        _windowTitle = ""
    End Sub

    ''' <summary>
    ''' Constructor.
    ''' </summary>
    ''' <param name="cycle">The cycle</param>
    ''' <param name="windowNumber">The window number (1 based).</param>
    ''' <param name="sensorgramCaption"></param>
    ''' <param name="windowTitle"></param>
    ''' <remarks></remarks>
    Protected Sub New(ByVal cycle As CycleItemBase, ByVal windowNumber As Integer, ByVal sensorgramCaption As String, ByVal windowTitle As String)
        ' This chains to the first constructor, which clears caption and title, and then
        ' overwrites them with the given values.
        Me.New(cycle, windowNumber)
        _sensorgramCaption = sensorgramCaption
        _windowTitle = windowTitle

    End Sub
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Sets the Sensorgram Caption.
    ''' </summary>
    ''' <param name="caption">The caption to set.</param>
    Public Sub SetSensorgramCaption(ByVal caption As String)
        _sensorgramCaption = caption
    End Sub
#End Region

#Region "Public Properties"
    ''' <summary>
    ''' Returns the window number.
    ''' </summary>
    ReadOnly Property WindowNumber() As Integer
        Get
            Return _windowNumber
        End Get
    End Property

    ''' <summary>
    ''' The name of the window.
    ''' </summary>
    Public ReadOnly Property Name() As String
        Get
            ' The name is the window number as text, for example "2". WindowItemCollectionBase
            ' finds windows by this name and rejects a second window with the same name.
            Return _windowNumber.ToString
        End Get
    End Property

    ''' <summary>
    ''' The cycle that the window belongs to.
    ''' </summary>
    ReadOnly Property Cycle() As CycleItemBase
        Get
            Return _cycle
        End Get
    End Property

    ''' <summary>
    ''' The curves in the window's curve collection.
    ''' </summary>
    ReadOnly Property Curves() As CurveItemCollectionBase
        Get
            Return _curveItems
        End Get
    End Property

    ''' <summary>
    ''' The Axis Array.
    ''' </summary>
    ReadOnly Property AxisArray() As AxisItemBase()
        Get
            Return _axisArray
        End Get
    End Property

    ''' <summary>
    ''' The Sensorgram caption.
    ''' </summary>
    Public ReadOnly Property SensorgramCaption() As String
        Get
            Return _sensorgramCaption
        End Get
    End Property

    ''' <summary>
    ''' Sensorgram Title.
    ''' </summary>
    Public ReadOnly Property SensorgramTitle() As String
        Get
            Return _windowTitle
        End Get
    End Property
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Get the save stream for the window item.
    ''' </summary>
    ''' <returns>The save stream for the window item.</returns>
    Public Function GetSaveStream() As String
        Dim sb As New Text.StringBuilder
        sb = New Text.StringBuilder
        ' Each entry is written as a key=value line ending in LF, for example "Caption=Run A" LF
        ' "Title=Fc 2" LF. Values are trimmed on write, and the axis streams follow.
        sb.Append(_SENSORGRAM_CAPTION)
        sb.Append("=")
        sb.Append(_sensorgramCaption.Trim)
        sb.Append(ControlChars.Lf)

        sb.Append(_SENSORGRAM_TITLE)
        sb.Append("=")
        sb.Append(_windowTitle.Trim)
        sb.Append(ControlChars.Lf)

        ' Axis streams are appended in array order. A Nothing array makes this loop throw.
        For Each axis As AxisItemBase In _axisArray
            sb.Append(axis.GetSaveStream)
        Next axis
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Reads the sensorgram caption and title values from 'stream'.
    ''' </summary>
    ''' <param name="stream"></param>
    Protected Sub ParseSaveStream(ByVal stream As String)
        Dim pos As Int32
        Dim key As String
        Dim value As String

        ' Splitting on LF only means a CR from CRLF input stays at the end of the value.
        For Each line As String In stream.Split(ControlChars.Lf)
            pos = line.IndexOf("=")
            ' A pos greater than 0 skips lines that have no "=" or start with "=". The value is
            ' everything after the first "=", so it may itself contain "=".
            If pos > 0 Then
                key = line.Substring(0, pos)
                value = line.Substring(pos + 1)
                ' Keys match exactly and are case-sensitive. Other keys, such as axis entries, are
                ' ignored, and a repeated key keeps its last value.
                Select Case key
                    Case _SENSORGRAM_CAPTION
                        _sensorgramCaption = value
                    Case _SENSORGRAM_TITLE
                        _windowTitle = value
                    Case Else
                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the window name.
    ''' </summary>
    ''' <returns>The window name.</returns>
    Public Overrides Function ToString() As String
        ' Window 1 is shown as just the cycle number, for example "5". Any other window is shown
        ' as cycle:window, for example "5:2".
        If _windowNumber = 1 Then
            Return _cycle.CycleNumber.ToString
        End If
        Dim sb As New StringBuilder(8)
        sb.Append(_cycle.CycleNumber.ToString)
        sb.Append(":"c)
        sb.Append(_windowNumber.ToString)
        Return sb.ToString
    End Function
#End Region

#Region "IDisposable Pattern"
    Private disposedValue As Boolean = False    ' To detect redundant calls

    ''' <summary>
    ''' Releases any unmanaged resources and calls the <see cref="IDisposable.Dispose"/> method of any
    ''' objects that are aggregated by the instance.
    ''' </summary>
    ''' <param name="disposing">Indicates explicit disposal of resources:</param>
    ''' <remarks>If the object instance is not disposed explicitly with the <see cref="IDisposable.Dispose"/>
    ''' or <see cref="M:IDisposable.WindowItemBase.Dispose"/> methods, then this method gets called by the
    ''' garbage collector with <paramref name="disposing"/> receiving a value of <see langword="False" />.
    ''' When the method is called with <paramref name="disposing"/> hvaing a value of <see langword="True" />,
    ''' it is safe to dispose any managed object references as well as free unmanaged resources.</remarks>
    ''' <history>
    ''' 	2/15/2006	Created
    ''' </history>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' After the first call, repeated calls do nothing.
        If Not Me.disposedValue Then
            If disposing Then
                If _curveItems IsNot Nothing Then
                    _curveItems.Dispose()
                    _curveItems = Nothing
                End If

                ' Only the reference to the cycle is dropped. The cycle itself is not disposed
                ' here.
                _cycle = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' Releases the resources internally managed by the current instance.
    ''' </summary>
    ''' <remarks>If a third-party is required to dispose this instance of the object, then 
    ''' <see cref="IDisposable.Dispose"/> or <see cref="M:IDisposable.WindowItemBase.Dispose"/> methods must be explicitly
    ''' called by the thrid-party's code.</remarks>
    ''' <history>
    ''' 	2/15/2006	Created
    ''' </history>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
