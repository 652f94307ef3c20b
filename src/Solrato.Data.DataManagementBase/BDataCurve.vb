' Wraps an integer handle to a native curve and turns every nonzero or negative status from the
' native d* calls into a BDataException, so callers never see raw codes except from InterpolateY.
' A curve comes from a constructor (empty, existing handle, new segmented or new XY), from Open on
' a result block or a storage, or from Clone. Colour, line style, marker, overlay and hidden flags
' live only in managed fields and travel separately from the point data: Open reads them, Save
' writes them, CopyMetaDataTo copies them. Point data, labels, units, scaling and time corrections
' stay in the native curve and are queried through the handle on every access. Dispose deletes the
' handle, which must be nonzero for most members.
Imports System.Text
Imports System.Drawing

''' <summary>
''' Owns the native curve behind _bdataCurveHandle: Dispose and Open(storage) delete it with
''' dCrvDelete, so two instances built with New(handle) on one handle would both delete it.
''' </summary>
Public Class BDataCurve
    Implements IDisposable
    Implements ICloneable

#Region "Private & Public Data Members"
    ''' <summary>
    ''' Zero means no native curve; IsNull tests this and most members throw NullBDataHandle when it
    ''' holds.
    ''' </summary>
    Private _bdataCurveHandle As Integer
    ''' <summary>
    ''' Holds no entries of its own; every member reads and writes through this curve's handle, so
    ''' it reflects whatever handle is current at call time.
    ''' </summary>
    Private _timeCorrection As New TimeCorrectionList(Me)
    ''' <summary>
    ''' Win32 colour value as used by ColorTranslator; written to the attribute stream in
    ''' hexadecimal.
    ''' </summary>
    Private _curveColor As Integer
    Private _lineStyle As Integer
    Private _markerStyle As Integer
    Private _markerSize As Integer
    Private _displayOverlay As Boolean
    Private _hidden As Boolean

    ''' <summary>
    ''' Each key ends with "=" because Open(storage) compares the text up to and including the first
    ''' "=" with these constants.
    ''' </summary>
    Private Const _CURVE_COLOR As String = "Color="
    Private Const _CURVE_LINESTYLE As String = "Line="
    Private Const _CURVE_MARKERSTYLE As String = "Marker="
    Private Const _CURVE_MARKERSIZE As String = "MarkerSize="
    Private Const _CURVE_OVERLAY As String = "Overlay="
    Private Const _CURVE_HIDDEN As String = "Hidden="
    ''' <summary>
    ''' Flags are written as "-1" or "0"; on load only an exact "-1" counts as true, so any other
    ''' text reads as false.
    ''' </summary>
    Private Const _ATTRIBUTE_TRUE As String = "-1"
    Private Const _ATTRIBUTE_FALSE As String = "0"
    ''' <summary>
    ''' Fixed stream name inside the storage where Save writes and Open reads the attribute text.
    ''' </summary>
    Private Const STREAM_ATTRIBUTES As String = ChrW(3) & "Attributes"
    ''' <summary>
    ''' Success status; InterpolateY compares the native result with it.
    ''' </summary>
    Public Const BDATA_OK As Integer = BDE_OK
#End Region

    ''' <summary>
    ''' Leaves the handle at zero; Open(storage) can then fill it, and nothing is deleted before
    ''' that.
    ''' </summary>
    Public Sub New()
        _bdataCurveHandle = 0
    End Sub

    ''' <summary>
    ''' Wraps an existing native handle without checking it; this instance deletes it on Dispose.
    ''' </summary>
    Public Sub New(ByVal bdataCurveHandle As Integer)
        Me._bdataCurveHandle = bdataCurveHandle
    End Sub

    ''' <summary>
    ''' Builds a new segmented curve; the curveType argument only guards that the caller chose this
    ''' overload, so any other type gives an ArgumentException before anything native is created.
    ''' </summary>
    Public Sub New(ByVal curveType As BDataCurveType, ByVal curveClass As BDataCurveClass, ByVal maxQShifts As Integer)
        If curveType <> BDataCurveType.Segmented Then
            Throw New ArgumentException("Invalid bdata curve type")
        End If
        ' A zero handle means creation failed, and the reason is read with dGetLastErr rather than
        ' from the return value.
        _bdataCurveHandle = dCrvSCreate(curveClass, maxQShifts)
        If _bdataCurveHandle = 0 Then
            Throw New BDataException(dGetLastErr, "dCrvSCreate")
        End If
    End Sub
    ''' <summary>
    ''' Same guard as the segmented constructor, but only XY is accepted; the third argument type
    ''' alone selects this overload.
    ''' </summary>
    Public Sub New(ByVal curveType As BDataCurveType, ByVal curveClass As BDataCurveClass, ByVal curveDataType As BDataCurveDataType)
        If curveType <> BDataCurveType.XY Then
            Throw New ArgumentException("Invalid bdata curve type")
        End If
        ' As with dCrvSCreate, zero means failure and the code comes from dGetLastErr.
        _bdataCurveHandle = dCrvXYCreate(curveClass, curveDataType, 0)
        If _bdataCurveHandle = 0 Then
            Throw New BDataException(dGetLastErr, "dCrvXYCreate")
        End If
    End Sub

    ''' <summary>
    ''' Loads curve number curveIndex of a result block into the handle this instance already holds,
    ''' then reads its display attributes from the same block.
    ''' </summary>
    Public Sub Open(ByVal resultBlockHandle As Integer, ByVal curveIndex As Integer)
        Dim overlay As Integer
        Dim extendedInfo As Integer = 0
        Dim reserved2 As Integer

        ' Load the curve
        Dim result As Integer
        ' The existing handle is passed in, so the curve is loaded into it rather than a new one
        ' being created; a nonzero status is thrown as is.
        result = dRFLoadCrv(resultBlockHandle, curveIndex, _bdataCurveHandle)
        If result <> 0 Then
            Throw New BDataException(result, "dRFLoadCrv")
        End If

        ' Load the attributes
        result = dRFLoadAttr(resultBlockHandle, curveIndex, _curveColor, _
                            extendedInfo, _lineStyle, reserved2, _markerStyle, _
                            _markerSize, overlay)
        ' A failed attribute read does not fail Open: the curve stays loaded and fixed defaults
        ' are used instead, with line style 6 matching the solid default of
        ' CreateLinkedBChartCurve. _hidden is left as it was in both branches.
        If result <> 0 Then
            ' Set default values if attributes are not saved (for example for extracted curves)
            _curveColor = QBColor(1)
            _lineStyle = 6
            _markerStyle = 0
            _markerSize = 10
            _displayOverlay = False
        Else
            _displayOverlay = (overlay <> 0)
        End If

    End Sub

    ''' <summary>
    ''' Loads a curve and its attribute text from a storage; a new handle replaces the current one
    ''' only after the load has succeeded.
    ''' </summary>
    Public Sub Open(ByVal storageHandle As Integer)
        Dim numBytes As Integer
        Dim result As Integer
        Dim index As Integer
        Dim keyWord As String
        Dim value As String

        ' Load the curve
        result = dCrvLoad(storageHandle)
        ' dCrvLoad returns the new handle, so zero is its failure value and the code comes from
        ' dGetLastErr.
        If result = 0 Then
            Throw New BDataException(dGetLastErr, "dCrvLoad")
        End If
        ' The old curve is deleted only now, after the load worked, so a failed load leaves this
        ' instance as it was.
        If _bdataCurveHandle <> 0 Then
            dCrvDelete(_bdataCurveHandle)
        End If
        _bdataCurveHandle = result

        ' Load the attributes
        Dim attribs As String
        ' Asks for the byte size of the attribute stream so a large enough buffer can be built.
        result = dStmGetSize(storageHandle, STREAM_ATTRIBUTES, numBytes)
        If result < 0 Then
            Throw New BDataException(dGetLastErr, "dStmGetSize")
        End If

        ' One extra character beyond the reported size is allocated. Example: for 40 bytes the
        ' buffer holds 41 null characters and attribs.Length (41) is passed as the capacity.
        attribs = New String(vbNullChar, numBytes + 1)
        result = dStmLoad(storageHandle, STREAM_ATTRIBUTES, attribs, attribs.Length, numBytes)
        If result <> 0 Then
            Throw New BDataException(dGetLastErr, "dStmLoad")
        End If
        ' Each Lf-separated line is parsed as key=value. Lines with no "=" or with "=" as the
        ' first character are skipped, as are unknown keys, and a field whose key is missing keeps
        ' its current value.
        For Each line As String In attribs.Split(ControlChars.Lf)
            index = line.IndexOf("=")

            If index > 0 Then
                ' The key keeps its "=" so it compares directly with the constants. Example:
                ' "Line=6" gives keyWord "Line=" and value "6".
                keyWord = line.Substring(0, index + 1)
                value = line.Substring(index + 1)
                value = value.Trim()

                Select Case keyWord
                    Case _CURVE_COLOR
                        ' color in stream is in hexadecimals!
                        _curveColor = System.Convert.ToInt32(value, 16)
                    Case _CURVE_LINESTYLE
                        ' Integer.Parse throws on text that is not an integer, which aborts Open
                        ' after the curve has already been replaced.
                        _lineStyle = Integer.Parse(value)
                    Case _CURVE_MARKERSTYLE
                        _markerStyle = Integer.Parse(value)
                    Case _CURVE_MARKERSIZE
                        _markerSize = Integer.Parse(value)
                    Case _CURVE_OVERLAY
                        _displayOverlay = (value = _ATTRIBUTE_TRUE)
                    Case _CURVE_HIDDEN
                        _hidden = (value = _ATTRIBUTE_TRUE)
                End Select
            End If
        Next

    End Sub

    ''' <summary>
    ''' Writes the curve and then its attribute text to a storage; Open(storage) reads back what
    ''' this writes.
    ''' </summary>
    Public Sub Save(ByVal storageHandle As Integer)
        Dim result As Integer

        ' The curve is saved first; if it fails no attribute stream is written.
        result = dCrvSave(storageHandle, _bdataCurveHandle)
        If result <> 0 Then
            Throw New BDataException(result, "dCrvSave")
        End If

        ' Save the attributes
        Dim attribs As New StringBuilder()
        attribs.Append(_CURVE_COLOR)
        ' Hex gives uppercase hexadecimal without prefix, e.g. 255 becomes "FF", which Open parses
        ' with base 16.
        attribs.Append(Hex(_curveColor))
        attribs.Append(ControlChars.Lf)

        attribs.Append(_CURVE_LINESTYLE)
        attribs.Append(_lineStyle.ToString)
        attribs.Append(ControlChars.Lf)

        attribs.Append(_CURVE_MARKERSTYLE)
        attribs.Append(_markerStyle.ToString)
        attribs.Append(ControlChars.Lf)

        attribs.Append(_CURVE_MARKERSIZE)
        attribs.Append(_markerSize.ToString)
        attribs.Append(ControlChars.Lf)

        ' Overlay is written as "-1" or "0", the values Open compares against.
        attribs.Append(_CURVE_OVERLAY)
        If _displayOverlay Then
            attribs.Append(_ATTRIBUTE_TRUE)
        Else
            attribs.Append("0")
        End If
        attribs.Append(ControlChars.Lf)

        ' Skip the "Hidden=" line if the hidden-property is false
        If _hidden Then
            attribs.Append(_CURVE_HIDDEN)
            If _hidden Then
                attribs.Append(_ATTRIBUTE_TRUE)
            Else
                attribs.Append("0")
            End If
            attribs.Append(ControlChars.Lf)
        End If

        ' Unlike most calls here, only a negative status counts as failure.
        result = dStmSave(storageHandle, STREAM_ATTRIBUTES, attribs.ToString, attribs.Length)
        If result < 0 Then
            Throw New BDataException(result, "dStmSave")
        End If

    End Sub

    ''' <summary>
    ''' Both offset and delta are divided by 1000 before reaching the native call. Example: xOffset
    ''' 2500 and xDelta 10 arrive as 2.5 and 0.01.
    ''' </summary>
    Public Sub SetDataSampleProperties(ByVal xOffset As Double, ByVal xDelta As Double, ByVal meanCalculation As Integer)
        Dim result As Integer
        result = dCrvSSetDataSamp(_bdataCurveHandle, xOffset / 1000, xDelta / 1000, meanCalculation)
        If result <> 0 Then
            Throw New BDataException(result, "dCrvSSetDataSamp")
        End If
    End Sub

    ''' <summary>
    ''' Only segmented curves can take new segments; an XY curve throws InvalidCurveType before any
    ''' native call. CurveType itself throws if the handle is zero.
    ''' </summary>
    Public Sub CreateNewSegment(ByVal maxCurveLength As Integer)
        Dim result As Integer
        If CurveType <> BDataCurveType.Segmented Then
            Throw New BDataException(BDataExceptionType.InvalidCurveType)
        End If
        ' The third argument is passed as the literal 1.
        result = dCrvSCreateNewSeg(_bdataCurveHandle, maxCurveLength, 1)
        If result <> 0 Then
            Throw New BDataException(result, "dCrvSCreateNewSeg")
        End If
    End Sub

    ''' <summary>
    ''' Creates a bdata curve handle with identical settings as this curve. The original and the clone are
    ''' not linked.
    ''' </summary>
    ''' <returns>The bdata handle for the new curve.</returns>
    Public Function CreateClonedBdataCurveHandle() As Integer
        ' Returns a raw handle rather than a BDataCurve, so the caller owns it and must delete it;
        ' no display attributes come with it. Clone uses the same native arguments and wraps the
        ' result.
        If _bdataCurveHandle = 0 Then
            Throw New BDataException(BDataExceptionType.NullBDataHandle)
        End If
        Dim newHandle As Integer = dCrvClone(_bdataCurveHandle, 2, 0, -1)
        If newHandle = 0 Then
            Throw New BDataException(dGetLastErr, "dCrvClone")
        End If
        Return newHandle
    End Function

#Region "Properties"
    ''' <summary>
    ''' Exposes the raw handle for native calls elsewhere; this instance still deletes it on
    ''' Dispose.
    ''' </summary>
    Public ReadOnly Property BDataCurveHandle() As Integer
        Get
            Return _bdataCurveHandle
        End Get
    End Property

    Public Property CurveColor() As System.Drawing.Color
        Get
            ' Converts the stored Win32 value to a Color on each read; the setter stores the Win32
            ' form, so only what ToWin32 keeps survives.
            Return Drawing.ColorTranslator.FromWin32(_curveColor)
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _curveColor = Drawing.ColorTranslator.ToWin32(Value)
        End Set
    End Property

    ''' <summary>
    ''' This property returns the win32 value which directly codes a color.
    ''' </summary>
    Public Property CurveColorAsWin32() As Integer
        Get
            Return _curveColor
        End Get
        Set(ByVal Value As Integer)
            _curveColor = Value
        End Set
    End Property

    Public ReadOnly Property DisplayOverlay() As Boolean
        Get
            Return _displayOverlay
        End Get
    End Property

    Public ReadOnly Property LineStyle() As Integer
        Get
            Return _lineStyle
        End Get
    End Property

    Public Property Hidden() As Boolean
        Get
            Return _hidden
        End Get
        Set(ByVal Value As Boolean)
            _hidden = Value
        End Set
    End Property

    ''' <summary>
    ''' Queries the native curve on every read; the class comes back through the info output of
    ''' dCrvGetInfo.
    ''' </summary>
    Public ReadOnly Property CurveClass() As BDataCurveClass
        Get
            Dim result, info, reserved2 As Integer
            If _bdataCurveHandle = 0 Then
                Throw New BDataException(BDataExceptionType.NullBDataHandle)
            End If
            result = dCrvGetInfo(_bdataCurveHandle, info, reserved2)
            If result <> 0 Then
                Throw New BDataException(dGetLastErr, "dCrvGetInfo")
            Else
                Return CType(info, BDataCurveClass)
            End If
        End Get
    End Property

    Public ReadOnly Property CurveType() As BDataCurveType
        Get
            If _bdataCurveHandle = 0 Then
                Throw New BDataException(BDataExceptionType.NullBDataHandle)
            End If
            Dim crvType As Integer = dCrvGetType(_bdataCurveHandle)
            ' The native type codes map 1 to Segmented and 2 to XY; any other return, including
            ' negative ones, is thrown as a dCrvGetType error.
            Select Case crvType
                Case 1
                    Return BDataCurveType.Segmented
                Case 2
                    Return BDataCurveType.XY
                Case Else
                    Throw New BDataException(crvType, "dCrvGetType")
            End Select
        End Get
    End Property

    Public Property Name() As String
        Get
            If _bdataCurveHandle = 0 Then
                Throw New BDataException(BDataExceptionType.NullBDataHandle)
            End If
            ' The native call fills a 33-character buffer and returns the number of characters
            ' written. Example: a result of 5 returns the first 5 characters and drops the
            ' trailing nulls. A negative result is an error code.
            Dim nameBuffer As New String(vbNullChar, 33)
            Dim result As Integer
            result = dCrvGetName(_bdataCurveHandle, nameBuffer, nameBuffer.Length)
            If result >= 0 Then
                Return nameBuffer.Substring(0, result)
            Else
                Throw New BDataException(result, "dCrvGetName")
            End If
        End Get
        Set(ByVal value As String)
            If _bdataCurveHandle = 0 Then
                Throw New BDataException(BDataExceptionType.NullBDataHandle)
            End If
            Dim result As Integer
            ' A nonzero status, for example for a value the native side rejects, becomes a
            ' BDataException.
            result = dCrvSetName(_bdataCurveHandle, value)
            If result <> 0 Then
                Throw New BDataException(result, "dCrvSetName")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Axis 0 is the x axis and axis 1 the y axis in the label and unit calls; each getter uses the
    ''' same 33-character buffer and length rule as Name.
    ''' </summary>
    Public Property XLabel() As String
        Get
            If _bdataCurveHandle = 0 Then
                Throw New BDataException(BDataExceptionType.NullBDataHandle)
            End If
            Dim x As New String(vbNullChar, 33)
            Dim result As Integer = dCrvGetAxisLabel(_bdataCurveHandle, 0, x, x.Length)
            If result >= 0 Then
                Return x.Substring(0, result)
            Else
                Throw New BDataException(result, "dCrvGetAxisLabel")
            End If
        End Get
        Set(ByVal value As String)
            If _bdataCurveHandle = 0 Then
                Throw New BDataException(BDataExceptionType.NullBDataHandle)
            End If
            Dim result As Integer
            result = dCrvSetAxisLabel(_bdataCurveHandle, 0, value)
            If result <> 0 Then
                Throw New BDataException(result, "dCrvSetAxisLabel")
            End If
        End Set
    End Property

    Public Property YLabel() As String
        Get
            If _bdataCurveHandle = 0 Then
                Throw New BDataException(BDataExceptionType.NullBDataHandle)
            End If
            Dim y As New String(vbNullChar, 33)
            Dim result As Integer = dCrvGetAxisLabel(_bdataCurveHandle, 1, y, y.Length)
            If result >= 0 Then
                Return y.Substring(0, result)
            Else
                Throw New BDataException(result, "dCrvGetAxisLabel")
            End If
        End Get
        Set(ByVal value As String)
            If _bdataCurveHandle = 0 Then
                Throw New BDataException(BDataExceptionType.NullBDataHandle)
            End If
            Dim result As Integer
            result = dCrvSetAxisLabel(_bdataCurveHandle, 1, value)
            If result <> 0 Then
                Throw New BDataException(result, "dCrvSetAxisLabel")
            End If
        End Set
    End Property

    Public Property XUnit() As String
        Get
            If _bdataCurveHandle = 0 Then
                Throw New BDataException(BDataExceptionType.NullBDataHandle)
            End If
            Dim u As New String(vbNullChar, 33)
            Dim result As Integer = dCrvGetAxisUnit(_bdataCurveHandle, 0, u, u.Length)
            If result >= 0 Then
                Return u.Substring(0, result)
            Else
                Throw New BDataException(result, "dCrvGetAxisUnit")
            End If
        End Get
        Set(ByVal value As String)
            If _bdataCurveHandle = 0 Then
                Throw New BDataException(BDataExceptionType.NullBDataHandle)
            End If
            Dim result As Integer
            result = dCrvSetAxisUnit(_bdataCurveHandle, 0, value)
            If result <> 0 Then
                Throw New BDataException(result, "dCrvSetAxisUnit")
            End If
        End Set
    End Property

    Public Property YUnit() As String
        Get
            If _bdataCurveHandle = 0 Then
                Throw New BDataException(BDataExceptionType.NullBDataHandle)
            End If
            Dim u As New String(vbNullChar, 33)
            Dim result As Integer = dCrvGetAxisUnit(_bdataCurveHandle, 1, u, u.Length)
            If result >= 0 Then
                Return u.Substring(0, result)
            Else
                Throw New BDataException(result, "dCrvGetAxisUnit")
            End If
        End Get
        Set(ByVal value As String)
            If _bdataCurveHandle = 0 Then
                Throw New BDataException(BDataExceptionType.NullBDataHandle)
            End If
            Dim result As Integer
            result = dCrvSetAxisUnit(_bdataCurveHandle, 1, value)
            If result <> 0 Then
                Throw New BDataException(result, "dCrvSetAxisUnit")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the live list bound to this curve; the setter does not swap objects but
    ''' copies the source's entries into this curve's native table.
    ''' </summary>
    Public Property TimeCorrection() As TimeCorrectionList
        Get
            Return _timeCorrection
        End Get
        Set(ByVal Value As TimeCorrectionList)
            _timeCorrection.ReplaceTimeCorrectionDataWith(Value)
        End Set
    End Property

    ''' <summary>
    ''' Index-based access with no handle check here; a zero handle or bad index surfaces as the
    ''' native error code.
    ''' </summary>
    Public Sub GetPoint(ByVal index As Integer, ByRef x As Double, ByRef y As Double)
        Dim result As Integer = dCrvGetPt(_bdataCurveHandle, index, x, y)
        If result <> 0 Then
            Throw New BDataException(result, "dCrvGetPt")
        End If
    End Sub

    ''' <summary>
    ''' Narrows the doubles to Single for PointF, so precision beyond Single is lost.
    ''' </summary>
    Public Function GetPoint(ByVal index As Integer) As PointF
        Dim x, y As Double
        GetPoint(index, x, y)
        Return New PointF(x, y)
    End Function

    ''' <summary>
    ''' Returns the index of the point the native lookup chose for fromX and fills x and y with that
    ''' point's coordinates.
    ''' </summary>
    Public Function GetPointFromX(ByVal fromX As Double, ByRef x As Double, ByRef y As Double) As Integer
        If _bdataCurveHandle = 0 Then
            Throw New BDataException(BDataExceptionType.NullBDataHandle)
        End If
        Dim index As Integer
        Dim result As Integer = dCrvGetPtFromX(_bdataCurveHandle, fromX, index, x, y)
        If result <> 0 Then
            Throw New BDataException(result, "dCrvGetPtFromX")
        End If
        Return index
    End Function

    ''' <summary>
    ''' Unlike other members, this returns instead of throwing for a bad data point or an x outside
    ''' the range, so callers must check the result before trusting interpolatedY. Any other nonzero
    ''' code throws.
    ''' </summary>
    Public Function InterpolateY(ByVal fromX As Double, ByRef interpolatedY As Double) As Integer
        If _bdataCurveHandle = 0 Then
            Throw New BDataException(BDataExceptionType.NullBDataHandle)
        End If
        Dim result As Integer = dCrvInterpolateY(_bdataCurveHandle, fromX, interpolatedY)
        Select Case result
            Case BDATA_OK, BDE_BADDATAPT, BDE_OUTOFRANGE
                Return result
            Case Else
                Throw New BDataException(result, "dCrvInterpolateY")
        End Select
    End Function

    ''' <summary>
    ''' A negative count is an error code; zero is a valid empty curve.
    ''' </summary>
    Public ReadOnly Property NumberOfPoints() As Integer
        Get
            Dim nrPoints As Integer = dCrvGetNoPts(_bdataCurveHandle)
            If nrPoints < 0 Then
                Throw New BDataException(nrPoints, "dCrvGetNoPts")
            End If
            Return nrPoints
        End Get
    End Property

    ''' <summary>
    ''' Tries the segmented last-point call first; if that fails, for example on an XY curve, it
    ''' falls back to the point count and reads the point at that index.
    ''' </summary>
    Public Function GetLastPoint() As PointF
        If _bdataCurveHandle = 0 Then
            Throw New BDataException(BDataExceptionType.NullBDataHandle)
        End If
        Dim index As Integer
        Dim x As Double
        Dim y As Double
        Dim result As Integer
        result = dCrvSGetLastPt(_bdataCurveHandle, index, x, y)
        If result = 0 Then
            Return New PointF(x, y)
        End If
        result = dCrvGetNoPts(_bdataCurveHandle)
        If result > 0 Then
            result = dCrvGetPt(_bdataCurveHandle, result, x, y)
            If result = 0 Then
                Return New PointF(x, y)
            End If
        End If
        ' Reached when the fallback also failed. A negative result throws as a BDataException, and
        ' anything else, such as a count of 0, throws NoPointsInCurve.
        If result < 0 Then
            Throw New BDataException(result, "dCrvGetNoPts")
        Else
            Throw New BDataException(BDataExceptionType.NoPointsInCurve)
        End If
    End Function

    ''' <summary>
    ''' Same two-step lookup as GetLastPoint, but the fallback asks dCrvGetPt for index -1 instead
    ''' of reading the count first.
    ''' </summary>
    Public Function GetLastX() As Double
        If _bdataCurveHandle = 0 Then
            Throw New BDataException(BDataExceptionType.NullBDataHandle)
        End If
        Dim index As Integer
        Dim x, y As Double
        Dim result As Integer
        result = dCrvSGetLastPt(_bdataCurveHandle, index, x, y)
        If result = 0 Then
            Return x
        End If
        result = dCrvGetPt(_bdataCurveHandle, -1, x, y)
        If result = 0 Then
            Return x
        End If
        If result < 0 Then
            Throw New BDataException(result, "dCrvGetPt")
        Else ' no points
            Throw New BDataException(BDataExceptionType.NoPointsInCurve)
        End If
    End Function

    ''' <summary>
    ''' Passes the handle without a zero check; any nonzero status throws.
    ''' </summary>
    Public Sub ShrinkCurve()
        Dim result As Integer = dCrvShrink(_bdataCurveHandle)
        If result <> 0 Then
            Throw New BDataException(result, "dCrvShrink")
        End If
    End Sub

    Public Function IsNull() As Boolean
        Return _bdataCurveHandle = 0
    End Function

    ''' <summary>
    ''' Clears all point data and sets the number of points to zero.
    ''' </summary>
    Public Sub Clear()
        ' Only a negative status counts as failure here.
        Dim result As Integer
        result = dCrvClear(_bdataCurveHandle)
        If result < 0 Then
            Throw New BDataException(result, "dCrvClear")
        End If
    End Sub

#End Region

#Region "Create and Link to BChart curve"
    ''' <summary>
    ''' Creates and links a BChart curve to this BData curve. This BData curve will now be the data source of the BChart curve.
    ''' </summary>
    ''' <param name="chartId">The ID of the BChart drawing area were the BChart curve will be linked. Can be obtained by calling the ActiveXChartCtrl method BChartDrawAreaCreate.</param>
    ''' <param name="curveName">The name of the new curve. If "" is passed as curveName this method will not set the name.</param>
    ''' <param name="displayOnRightXAxis">Pass true if the curve should be mapped to the right x-axis (primary x-axis by default).</param>
    ''' <param name="color">The color of the curve (black by default).</param>
    ''' <param name="lineWidth">The width in points of the line. Default value 0 gives thin line, 1 gives 1 pt height and width, 2 =2pts, ...</param>
    ''' <param name="showQualityData">Pass true if the curve should show the quality values (default).</param>
    ''' <param name="lineStyle">The style of the line to be displayed. default = solid = 6</param>
    ''' <returns>The ID of the new curve.</returns>
    ''' <remarks>A result block handle must be 'active' in the process with data store, this is always the case when datastore is displayed and
    ''' measurements are done. A DataManagementBaseException is thrown if the call fails.</remarks>
    Public Function CreateLinkedBChartCurve(ByVal chartId As Integer, ByVal curveName As String, Optional ByVal displayOnRightXAxis As Boolean = False, Optional ByVal color As Integer = -1, Optional ByVal lineWidth As Integer = 0, Optional ByVal showQualityData As Boolean = True, Optional ByVal lineStyle As Integer = 6) As Integer

        ' On any failure after the chart curve exists, it is deleted with cCrvDelete before
        ' throwing, so no half-configured chart curve is left behind.
        Dim result As Integer
        Dim crvId As Integer

        ' The server instance comes from the curve type, so CurveType's check for a zero handle
        ' runs first. The Boolean is turned into an integer with CInt, which gives -1 for True and
        ' 0 for False. Ids of zero or below mean failure.
        crvId = BChart5.cCrvLCreate(chartId, dCrvGetSrvInst(CurveType), BDataCurveHandle, lineStyle, lineWidth, color, CInt(showQualityData))
        If crvId <= 0 Then
            Throw New DataManagementBaseException(DataManagementBaseExceptionType.ChartError, _
            "BChart.Dll cCrvLCreate: BCE=" & CStr(crvId))
        End If

        ' Registers the link on the data side; if this fails the chart curve just created is
        ' removed.
        result = dCrvSetLinkDependency(BDataCurveHandle, 0) ' link back
        If result <> 0 Then
            cCrvDelete(chartId, crvId)
            Throw New DataManagementBaseException(DataManagementBaseExceptionType.ChartError, _
            "BChart.Dll dCrvSetLinkDependency: BCE=" & CStr(result))
        End If

        ' An empty name leaves the chart's own name on the new curve.
        If curveName <> "" Then
            result = cCrvSetName(chartId, crvId, curveName)
            If result <> 0 Then
                cCrvDelete(chartId, crvId)
                Throw New DataManagementBaseException(DataManagementBaseExceptionType.ChartError, _
                "BChart.Dll cCrvSetName: BCE=" & CStr(result))
            End If
        End If

        If displayOnRightXAxis Then
            result = cCrvMapToAxis(chartId, crvId, 0, 3) 'map to right, do not auto hide
            If result <> 0 Then
                cCrvDelete(chartId, crvId)
                Throw New DataManagementBaseException(DataManagementBaseExceptionType.ChartError, _
                "BChart.Dll cCrvMapToAxis: BCE=" & CStr(result))
            End If
        End If


        Return crvId

    End Function

#End Region

#Region "Get and set methods for data points in array format"
    ''' <summary>
    ''' Core array export: the native call allocates the two arrays and returns raw pointers with
    ''' one shared length, which are wrapped in Handle objects that the caller must Free.
    ''' </summary>
    Public Sub GetArrays(ByVal dataType As BDataCurveDataType, ByVal removeBadData As Boolean, ByVal fromX As Double, ByVal toX As Double, ByRef xHandle As Handle, ByRef yHandle As Handle)
        Dim lenD As Integer
        Dim pX, pY As Integer
        Dim result As Integer
        ' The dataType and removeBadData values are passed as integers.
        result = dCrvGetArrays(_bdataCurveHandle, CType(dataType, Integer), CType(removeBadData, Integer), fromX, toX, pX, pY, lenD)
        ' Removed bug since pX,pY not set (In case of error). Opposite situation removes memory leak s.
        If result <> 0 Then
            Throw New BDataException(result, "dCrvGetArrays")
        Else
            ' Only Floats and Doubles produce handles; for any other data type xHandle and yHandle
            ' are left as passed in.
            Select Case dataType
                Case BDataCurveDataType.Floats
                    xHandle = New Handle(pX, lenD, HandleType.Floats)
                    yHandle = New Handle(pY, lenD, HandleType.Floats)
                Case BDataCurveDataType.Doubles
                    xHandle = New Handle(pX, lenD, HandleType.Doubles)
                    yHandle = New Handle(pY, lenD, HandleType.Doubles)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Passes 0 and 0 as the x range to the overload that takes a range.
    ''' </summary>
    Public Sub GetArrays(ByVal removeBadData As Boolean, ByRef xValues As Single(), ByRef yValues As Single())
        GetArrays(removeBadData, 0, 0, xValues, yValues)
    End Sub

    ''' <summary>
    ''' Copies the native float arrays into managed arrays and frees both native buffers in Finally,
    ''' so they are released even if a copy throws.
    ''' </summary>
    Public Sub GetArrays(ByVal removeBadData As Boolean, ByVal fromX As Double, ByVal toX As Double, ByRef xValues As Single(), ByRef yValues As Single())
        Dim xHandle As Handle = Nothing
        Dim yHandle As Handle = Nothing
        GetArrays(BDataCurveDataType.Floats, removeBadData, fromX, toX, xHandle, yHandle)
        Try
            xValues = xHandle.ToSingleArray
            yValues = yHandle.ToSingleArray
        Finally
            xHandle.Free()
            yHandle.Free()
        End Try
    End Sub

    ''' <summary>
    ''' Double counterpart of the Single overload, with the same fixed 0 and 0 range.
    ''' </summary>
    Public Sub GetArrays(ByVal removeBadData As Boolean, ByRef xValues As Double(), ByRef yValues As Double())
        GetArrays(removeBadData, 0, 0, xValues, yValues)
    End Sub

    ''' <summary>
    ''' Same copy-then-free pattern as the Single overload, using the Doubles data type.
    ''' </summary>
    Public Sub GetArrays(ByVal removeBadData As Boolean, ByVal fromX As Double, ByVal toX As Double, ByRef xValues As Double(), ByRef yValues As Double())
        Dim xHandle As Handle = Nothing
        Dim yHandle As Handle = Nothing
        GetArrays(BDataCurveDataType.Doubles, removeBadData, fromX, toX, xHandle, yHandle)
        Try
            xValues = xHandle.ToDoubleArray
            yValues = yHandle.ToDoubleArray
        Finally
            xHandle.Free()
            yHandle.Free()
        End Try
    End Sub

    ''' <summary>
    ''' Checks the lengths before any Handle is allocated, then wraps both arrays and frees the
    ''' handles whether or not the native call succeeds.
    ''' </summary>
    Public Sub SetArrays(ByVal xValues As Single(), ByVal yValues As Single())
        If (xValues.Length <> yValues.Length) Then
            Throw New ArgumentException("Arrays do not have the same length")
        End If

        Dim xHandle As New Handle(xValues)
        Dim yHandle As New Handle(yValues)
        Try
            SetArrays(xHandle, yHandle)
        Finally
            xHandle.Free()
            yHandle.Free()
        End Try
    End Sub

    ''' <summary>
    ''' Both handles must share type and point count because the native call takes a single type and
    ''' length for the pair.
    ''' </summary>
    Public Sub SetArrays(ByVal xHandle As Handle, ByVal yHandle As Handle)
        Dim result As Integer
        If xHandle.Type <> yHandle.Type Then
            Throw New ArgumentException("Arrays have different data type.")
        End If
        If xHandle.NoPoints <> yHandle.NoPoints Then
            Throw New ArgumentException("Arrays have different length.")
        End If

        ' Replaces the curve's points with the given arrays; it is named for XY curves, and a
        ' failing status is thrown.
        result = dCrvXYSetArrays(_bdataCurveHandle, xHandle.Type, xHandle.NoPoints, xHandle.Handle, yHandle.Handle)
        If result <> 0 Then
            Throw New BDataException(result, "dCrvXYSetArrays")
        End If
    End Sub

    ''' <summary>
    ''' Interpolates this curve at every x in xHandle. The native side allocates the y buffer, which
    ''' is wrapped with the count and type of xHandle, so yHandle lines up with xHandle point for
    ''' point and must be freed by the caller.
    ''' </summary>
    Public Sub InterpolateYArray(ByVal xHandle As Handle, ByRef yHandle As Handle)
        Dim result As Integer
        Dim pY As Integer
        result = dCrvInterpolateYArray(_bdataCurveHandle, xHandle.Type, xHandle.NoPoints, xHandle.Handle, pY)
        If result <> 0 Then
            Throw New BDataException(result, "dCrvInterpolateYArray")
        Else
            yHandle = New Handle(pY, xHandle.NoPoints, xHandle.Type)
        End If
    End Sub

    ''' <summary>
    ''' Samples this curve over the x range it shares with curve2 and interpolates curve2 at the
    ''' same x values. The result is three Float handles of equal length that the caller must Free.
    ''' </summary>
    Public Sub GetOverlappingInterpolatedArrays(ByVal curve2 As BDataCurve, ByRef xHandle As Handle, ByRef yHandle As Handle, ByRef yHandle2 As Handle)
        Dim fromX As Double
        Dim toX As Double
        Dim minXCurve1 As Double
        Dim minXCurve2 As Double
        Dim maxXCurve2 As Double
        Dim maxXCurve1 As Double
        Dim index As Integer
        Dim result As Integer

        ' The literal zeros fill the unused y outputs of GetMinMax; only the x extents matter
        ' here.
        Me.GetMinMax(minXCurve1, maxXCurve1, 0, 0)
        curve2.GetMinMax(minXCurve2, maxXCurve2, 0, 0)

        ' Disjoint x ranges leave nothing to sample, so this is an argument error.
        If (minXCurve1 > maxXCurve2 Or maxXCurve1 < minXCurve2) Then
            Throw New ArgumentException("Curves does not overlap.")
        End If

        ' The start is this curve's first x, or the first of its own points that is not below
        ' curve2's minimum, so no sample lies outside curve2's range.
        If (minXCurve1 >= minXCurve2) Then
            fromX = minXCurve1
        Else
            result = dCrvGetPtFromX(_bdataCurveHandle, minXCurve2, index, fromX, 0)
            If result <> 0 Then
                Throw New BDataException(result, "dCrvGetPtFromX")
            End If
            ' When the lookup returned a point just below curve2's start, the next point is used.
            ' Example: curve2 starts at 2.5 and the lookup gives x = 2 at index 4, so index 5
            ' becomes the start.
            If fromX < minXCurve2 Then
                result = dCrvGetPt(_bdataCurveHandle, index + 1, fromX, 0)
                If result <> 0 Then
                    Throw New BDataException(result, "dCrvGetPt")
                End If
            End If
        End If

        ' Mirror of the start logic: the end is this curve's last x or its last point not above
        ' curve2's maximum, stepping back one index when the lookup lands past it.
        If (maxXCurve1 <= maxXCurve2) Then
            toX = maxXCurve1
        Else
            result = dCrvGetPtFromX(_bdataCurveHandle, maxXCurve2, index, toX, 0)
            If result <> 0 Then
                Throw New BDataException(result, "dCrvGetPtFromX")
            End If
            If toX > maxXCurve2 Then
                result = dCrvGetPt(_bdataCurveHandle, index - 1, toX, 0)
                If result <> 0 Then
                    Throw New BDataException(result, "dCrvGetPt")
                End If
            End If
        End If

        ' Float arrays of this curve over [fromX, toX]; curve2 is then interpolated at exactly
        ' those x values.
        GetArrays(BDataCurveDataType.Floats, False, fromX, toX, xHandle, yHandle)
        curve2.InterpolateYArray(xHandle, yHandle2)

    End Sub
#End Region

#Region "Methods for phyisical manipulation of curves"
    ''' <summary>
    ''' The final 0 argument to dCrvGetMinMaxEx is fixed; errors are thrown under the name
    ''' dCrvGetMinMax.
    ''' </summary>
    Public Sub GetMinMax(ByRef minX As Double, ByRef maxX As Double, ByRef minY As Double, ByRef maxY As Double)
        If _bdataCurveHandle = 0 Then
            Throw New BDataException(BDataExceptionType.NullBDataHandle)
        End If
        Dim result As Integer = dCrvGetMinMaxEx(_bdataCurveHandle, minX, maxX, minY, maxY, 0)
        If result <> 0 Then
            Throw New BDataException(result, "dCrvGetMinMax")
        End If
    End Sub

    ''' <summary>
    ''' The x extents the native call also returns are discarded; only the y minimum and maximum
    ''' within [fromX, toX] reach the caller.
    ''' </summary>
    Public Sub GetLocalMinMax(ByVal fromX As Double, ByVal toX As Double, ByRef minY As Double, ByRef maxY As Double)
        If _bdataCurveHandle = 0 Then
            Throw New BDataException(BDataExceptionType.NullBDataHandle)
        End If
        Dim result As Integer
        Dim xMax As Double
        Dim xMin As Double
        result = dCrvGetLocalMinMax(_bdataCurveHandle, 0, fromX, toX, xMin, xMax, minY, maxY)
        If result <> 0 Then
            Throw New BDataException(result, "dCrvGetLocalMinMax")
        End If
    End Sub

    ''' <summary>
    ''' Each of the four extent properties runs a full GetMinMax, so reading all four makes four
    ''' native queries.
    ''' </summary>
    Public ReadOnly Property YMin() As Double
        Get
            Dim minX As Double, maxX As Double
            Dim minY As Double, maxY As Double
            GetMinMax(minX, maxX, minY, maxY)
            Return minY
        End Get
    End Property

    Public ReadOnly Property YMax() As Double
        Get
            Dim minX As Double, maxX As Double
            Dim minY As Double, maxY As Double
            GetMinMax(minX, maxX, minY, maxY)
            Return maxY
        End Get
    End Property

    Public ReadOnly Property XMin() As Double
        Get
            Dim minX As Double, maxX As Double
            Dim minY As Double, maxY As Double
            GetMinMax(minX, maxX, minY, maxY)
            Return minX
        End Get
    End Property

    Public ReadOnly Property XMax() As Double
        Get
            Dim minX As Double, maxX As Double
            Dim minY As Double, maxY As Double
            GetMinMax(minX, maxX, minY, maxY)
            Return maxX
        End Get
    End Property

    ''' <summary>
    ''' Transform moves the curve in X and Y direction. 
    ''' </summary>
    ''' <param name="dX">The amount to shift the curve in x in the curves units.</param>
    ''' <param name="dY">The amount to shift the curve in y in the curves units.</param>
    ''' <remarks>The transformation overwrites any earlier transformation of the curve.
    '''  So adding a translation even corresponding to a zero translation, removes an earlier transformation.
    ''' </remarks>
    Public Sub Transform(ByVal dX As Double, ByVal dY As Double)
        ' Sets the offset on the native curve, replacing any earlier one, as the summary states.
        Dim result As Integer = dCrvSetOfs(_bdataCurveHandle, dX, dY)
        If result <> 0 Then
            Throw New BDataException(result, "dCrvSetOfs")
        End If
    End Sub

    ''' <summary>
    ''' Rescale multiplies the point values with a scale factor.
    ''' </summary>
    ''' <param name="xScaleFactor">The scale factor for x.</param>
    ''' <param name="yScaleFactor">The scale factor for y.</param>
    ''' <remarks>The scaling is made with respect to (0,0) point and can be modified 
    ''' by transform. The transformation and scaling are defined by coordinates resp. 
    ''' scale factor. Each multiplication with a scale factor must be attended to.
    '''
    '''  A repetitive scaling with the same scale factor, does not scale more than once.
    '''  The transformation overwrites any earlier transformation of the curve.
    '''  So adding a scaling even corresponding to no scaling, removes an earlier 
    '''  transformation.
    ''' </remarks>
    Public Sub Rescale(ByVal xScaleFactor As Double, ByVal yScaleFactor As Double)
        Dim result As Integer
        ' Sets the scale factors on the native curve; repeated calls set rather than multiply.
        result = dCrvSetSF(_bdataCurveHandle, xScaleFactor, yScaleFactor)
        If result <> 0 Then
            Throw New BDataException(result, "dCrvSetSF")
        End If
    End Sub
#End Region

#Region "IDisposable Support"
    ''' <summary>
    ''' Guards against a second Dispose deleting the handle again.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            ' The managed list is only dropped on an explicit Dispose, while the native curve is
            ' deleted on every path.
            If disposing Then
                _timeCorrection = Nothing
            End If

            If _bdataCurveHandle <> 0 Then
                dCrvDelete(_bdataCurveHandle)
                ' Zeroing the handle makes IsNull true and makes members with a handle check throw
                ' NullBDataHandle instead of using a deleted curve.
                _bdataCurveHandle = 0
            End If

        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

    ''' <summary>
    ''' Makes an independent native copy with the same arguments as CreateClonedBdataCurveHandle,
    ''' then copies the managed display attributes onto the wrapper.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim newObj As New BDataCurve()
        newObj._bdataCurveHandle = dCrvClone(_bdataCurveHandle, 2, 0, -1)
        If newObj._bdataCurveHandle = 0 Then
            Throw New BDataException(dGetLastErr, "dCrvClone")
        End If
        CopyMetaDataTo(newObj)
        Return newObj
    End Function

    ''' <summary>
    ''' Copies colour, overlay, line style and marker settings only; Hidden and the destination's
    ''' handle are left as they are.
    ''' </summary>
    Public Sub CopyMetaDataTo(ByVal destinationCurve As BDataCurve)
        destinationCurve._curveColor = _curveColor
        destinationCurve._displayOverlay = _displayOverlay
        destinationCurve._lineStyle = _lineStyle
        destinationCurve._markerSize = _markerSize
        destinationCurve._markerStyle = _markerStyle
    End Sub

#Region "Nested Classes"

    ''' <summary>
    ''' Immutable pair of a start time and the delta that applies from it, as read back from the
    ''' native time-correction table.
    ''' </summary>
    Public Class TimeCorrectionEntry
        Private _fromTime As Double
        Public ReadOnly Property FromTime() As Double
            Get
                Return _fromTime
            End Get
        End Property

        Private _deltaTime As Double
        Public ReadOnly Property DeltaTime() As Double
            Get
                Return _deltaTime
            End Get
        End Property

        Public Sub New(ByVal fromTime As Double, ByVal deltaTime As Double)
            _fromTime = fromTime
            _deltaTime = deltaTime
        End Sub
    End Class

    ''' <summary>
    ''' Stateless view over the parent curve's native time-correction table: every member calls into
    ''' the parent's current handle, so a list obtained before Open or Dispose follows the handle
    ''' the parent holds at call time.
    ''' </summary>
    Public Class TimeCorrectionList
        Implements System.Collections.IEnumerable
        Private _parent As BDataCurve
        Public ReadOnly Property Count() As Integer
            Get
                ' A negative count is an error code and is thrown.
                Dim result As Integer = dCrvTimeCorrGetCount(_parent._bdataCurveHandle)
                If result < 0 Then
                    Throw New BDataException(result, "dCrvTimeCorrGetCount")
                End If
                Return result
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As TimeCorrectionEntry
            Get
                Dim result As Integer
                Dim fromTime, deltaTime As Double
                ' Reads one entry by position; out-of-range indexes surface as the native error
                ' code.
                result = dCrvTimeCorrGetFromIndex(_parent._bdataCurveHandle, index, fromTime, deltaTime)
                If result <> 0 Then
                    Throw New BDataException(result, "dCrvTimeCorrGetFromIndex")
                End If

                Return New TimeCorrectionEntry(fromTime, deltaTime)
            End Get
        End Property

        ''' <summary>
        ''' Friend, so only BDataCurve creates lists, each bound to its parent for life.
        ''' </summary>
        Friend Sub New(ByVal parent As BDataCurve)
            _parent = parent
        End Sub

        ''' <summary>
        ''' Copies the whole time-correction table from source's curve into the parent's curve in
        ''' one native set.
        ''' </summary>
        Friend Sub ReplaceTimeCorrectionDataWith(ByVal source As TimeCorrectionList)
            Dim result As Integer
            Dim noEntries As Integer = 0
            Dim timeCorrTablePtr As IntPtr
            If Not source Is Nothing Then
                result = dCrvTimeCorrGetArray(source._parent._bdataCurveHandle, noEntries, timeCorrTablePtr)
                If result <> 0 Then
                    Throw New BDataException(result, "dCrvTimeCorrGetArray")
                End If
            Else
                ' A Nothing source sends zero entries and a null pointer, which replaces the table
                ' with an empty one.
                timeCorrTablePtr = System.IntPtr.Zero
            End If

            result = dCrvTimeCorrSetArray(_parent._bdataCurveHandle, noEntries, timeCorrTablePtr)
            If result <> 0 Then
                Throw New BDataException(result, "dCrvTimeCorrSetArray")
            End If
        End Sub

        ''' <summary>
        ''' Appends one entry to the native table; the native call handles ordering and duplicates.
        ''' </summary>
        Public Sub Add(ByVal fromTime As Double, ByVal deltaTime As Double)
            Dim result As Integer = dCrvTimeCorrAdd(_parent._bdataCurveHandle, fromTime, deltaTime)
            If result <> 0 Then
                Throw New BDataException(result, "dCrvTimeCorrAdd")
            End If
        End Sub

        ''' <summary>
        ''' Asks the native table for the delta that applies at the given time.
        ''' </summary>
        Public Function GetDeltaTime(ByVal time As Double) As Double
            Dim result As Integer
            Dim dt As Double
            result = dCrvTimeCorrGetFromTime(_parent._bdataCurveHandle, time, dt)
            If result <> 0 Then
                Throw New BDataException(result, "dCrvTimeCorrGetFromTime")
            End If
            Return dt
        End Function

        ''' <summary>
        ''' Snapshots all entries into an ArrayList first, so changes made while enumerating do not
        ''' affect the running loop; a failed read stops the whole enumeration.
        ''' </summary>
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Dim result As Integer
            Dim fromTime, deltaTime As Double
            Dim al As New ArrayList
            For i As Integer = 0 To Count - 1
                result = dCrvTimeCorrGetFromIndex(_parent._bdataCurveHandle, i, fromTime, deltaTime)
                If result <> 0 Then
                    Throw New BDataException(result, "dCrvTimeCorrGetFromIndex")
                End If
                al.Add(New TimeCorrectionEntry(fromTime, deltaTime))
            Next
            Return al.GetEnumerator
        End Function
    End Class

#End Region

End Class
