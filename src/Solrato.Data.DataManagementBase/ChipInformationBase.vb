' Holds the descriptive data of a chip together with its spot information collection, and writes
' and reads it as LF-terminated key=value lines. GetSaveStream writes every field and then appends
' the spot collection's own stream. Derived classes load by calling the protected ParseSaveStream,
' which fills the protected fields directly. Dates travel as OLE Automation doubles formatted with
' the invariant culture. Dispose releases the spot collection.
Imports System
Imports System.Text
Imports System.Globalization


Public MustInherit Class ChipInformationBase
    Implements IDisposable

    ''' <summary>
    ''' After Clear the spot collection is Nothing, so a derived class must set _spotInformations
    ''' before GetSaveStream is called.
    ''' </summary>
    Protected Sub New()
        Clear()
    End Sub

    ''' <summary>
    ''' Only the spot collection is set; Clear is not called, so the string fields stay Nothing
    ''' rather than "".
    ''' </summary>
    Protected Sub New(ByVal spotInformationItems As SpotInformationItemCollectionBase)
        _spotInformations = spotInformationItems
    End Sub

    Protected Sub New(ByVal internalChipName As String, ByVal displayChipName As String, _
      ByVal chipId As String, ByVal lotNumber As String, _
      ByVal ifcName As String, ByVal ifcDescription As String, _
      ByVal numberOfFlowCells As Integer, ByVal numberOfSpots As Integer, _
      ByVal spotInformationItems As SpotInformationItemCollectionBase)

        _spotInformations = spotInformationItems

        _internalChipName = internalChipName
        _chipName = displayChipName
        _chipId = chipId
        _chipLotNumber = lotNumber
        _immobilizedWithIfc = ifcName
        _immobilizedWithIfcDescription = ifcDescription
        _numberOfFlowCells = numberOfFlowCells
        _numberOfSpotsPerFlowCell = numberOfSpots

        ' All three dates share one Date.Now reading, so a new chip starts with identical
        ' first-dock, modification and last-use times.
        _firstDockDate = Date.Now
        _lastModificationDate = _firstDockDate
        _lastUseDate = _firstDockDate
    End Sub

    ''' <summary>
    ''' Assigning Nothing sets the Date fields to Date.MinValue and the integers to 0. The spot
    ''' collection is dropped without being disposed.
    ''' </summary>
    Protected Sub Clear()
        _chipId = ""
        _chipLotNumber = ""
        _chipName = ""
        _firstDockDate = Nothing
        _immobilizedWithIfc = ""
        _immobilizedWithIfcDescription = ""
        _internalChipName = ""
        _lastModificationDate = Nothing
        _lastUseDate = Nothing
        _numberOfFlowCells = Nothing
        _numberOfSpotsPerFlowCell = Nothing
        _spotInformations = Nothing
    End Sub

    Public ReadOnly Property InternalChipName() As String
        Get
            Return _internalChipName
        End Get
    End Property

    Public ReadOnly Property ChipName() As String
        Get
            Return _chipName
        End Get
    End Property

    Public ReadOnly Property ChipId() As String
        Get
            Return _chipId
        End Get
    End Property

    Public ReadOnly Property ChipLotNumber() As String
        Get
            Return _chipLotNumber
        End Get
    End Property

    Public ReadOnly Property FirstDockDate() As Date
        Get
            Return _firstDockDate
        End Get
    End Property

    Public ReadOnly Property LastModificationDate() As Date
        Get
            Return _lastModificationDate
        End Get
    End Property

    Public ReadOnly Property LastUseDate() As Date
        Get
            Return _lastUseDate
        End Get
    End Property

    Public ReadOnly Property ImmobilizedWithIfc() As String
        Get
            Return _immobilizedWithIfc
        End Get
    End Property

    Public ReadOnly Property ImmobilizedWithIfcDescription() As String
        Get
            Return _immobilizedWithIfcDescription
        End Get
    End Property

    Public ReadOnly Property NumberOfFlowCells() As Integer
        Get
            Return _numberOfFlowCells
        End Get
    End Property

    Public ReadOnly Property NumberOfSpotsPerFlowCell() As Integer
        Get
            Return _numberOfSpotsPerFlowCell
        End Get
    End Property

    ''' <summary>
    ''' Spot details only matter when a flow cell has more than one spot: 1 gives False, 4 gives
    ''' True.
    ''' </summary>
    Public ReadOnly Property DisplaySpotInformation() As Boolean
        Get
            Return _numberOfSpotsPerFlowCell > 1
        End Get
    End Property

    Public ReadOnly Property SpotInformations() As SpotInformationItemCollectionBase
        Get
            Return _spotInformations
        End Get
    End Property

    ''' <summary>
    ''' The preserveOS9Compatiblity flag is only forwarded to the spot collection; the chip lines
    ''' themselves are always written the same way.
    ''' </summary>
    Public Function GetSaveStream(Optional ByVal preserveOS9Compatiblity As Boolean = False) As String
        Dim saveString As New StringBuilder()

        saveString.Append("Name=" & _internalChipName & vbLf)
        saveString.Append("DisplayName=" & _chipName & vbLf)
        saveString.Append("Id=" & _chipId & vbLf)
        saveString.Append("LotNo=" & _chipLotNumber & vbLf)
        ' ToOADate gives days as a double. The invariant format keeps "." as the decimal point on
        ' any locale, so a time of noon ends in ".5".
        saveString.Append("FirstDockDate=" & _firstDockDate.ToOADate().ToString(NumberFormatInfo.InvariantInfo) & vbLf)
        saveString.Append("LastUseTime=" & _lastUseDate.ToOADate().ToString(NumberFormatInfo.InvariantInfo) & vbLf)
        saveString.Append("IFC=" & _immobilizedWithIfc & vbLf)
        saveString.Append("IFCDesc=" & _immobilizedWithIfcDescription & vbLf)
        saveString.Append("LastModTime=" & _lastModificationDate.ToOADate().ToString(NumberFormatInfo.InvariantInfo) & vbLf)

        saveString.Append("NoFcs=" & _numberOfFlowCells & vbLf)
        saveString.Append("NoSpots=" & _numberOfSpotsPerFlowCell & vbLf)

        ' Nothing is inserted between the chip lines and this text, so the collection's stream
        ' must bring its own line structure.
        saveString.Append(_spotInformations.GetSaveStream(preserveOS9Compatiblity))

        Return saveString.ToString()
    End Function

    Protected Sub ParseSaveStream(ByVal stream As String)
        ' Only LF is split on; a CR before it would stay at the end of the value.
        Dim stringsToParse As String() = stream.Split(vbLf)
        Dim separator As Integer
        Dim valueName As String
        Dim value As String
        Dim stringToParse As String

        For Each stringToParse In stringsToParse
            ' IndexOf finds the first "=", so a value may contain "=" itself: "IFCDesc=a=b" yields
            ' the key IFCDesc and the value "a=b".
            separator = stringToParse.IndexOf("=")

            ' A result greater than 0 skips lines without "=" and lines that start with "=" (an
            ' empty key).
            If separator > 0 Then
                valueName = stringToParse.Substring(0, separator)
                value = stringToParse.Substring(separator + 1)

                ' Keys matching no constant, such as lines from the spot collection's stream, fall
                ' through untouched. A repeated key overwrites the earlier value.
                Select Case valueName
                    Case _KEY_CHIPNAME
                        _internalChipName = value
                    Case _KEY_CHIPDISPLAY
                        _chipName = value
                    Case _KEY_CHIPID
                        _chipId = value
                    Case _KEY_LOTNO
                        _chipLotNumber = value
                    Case _KEY_FIRSTDOCKDATE
                        ' Parsing with the invariant culture matches the writer. A malformed
                        ' number throws and leaves the fields set so far already updated.
                        _firstDockDate = DateTime.FromOADate(Double.Parse(value, NumberFormatInfo.InvariantInfo))
                    Case _KEY_LASTUSETIME
                        _lastUseDate = DateTime.FromOADate(Double.Parse(value, NumberFormatInfo.InvariantInfo))
                    Case _KEY_IFC
                        _immobilizedWithIfc = value
                    Case _KEY_IFCDESC
                        _immobilizedWithIfcDescription = value
                    Case _KEY_LASTMODTIME
                        _lastModificationDate = DateTime.FromOADate(Double.Parse(value, NumberFormatInfo.InvariantInfo))
                    Case _KEY_NOFCS
                        ' This Integer.Parse uses the current culture, unlike the date values
                        ' above.
                        _numberOfFlowCells = Integer.Parse(value)
                    Case _KEY_NOSPOTS
                        _numberOfSpotsPerFlowCell = Integer.Parse(value)
                End Select
            End If
        Next
    End Sub

#Region "IDisposable Support"

    Private disposedValue As Boolean = False        ' Dient zum Erkennen redundanter Aufrufe.

    ' IDisposable
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' The spot collection is disposed only on the disposing path, but disposedValue is set
        ' either way, so a second call does nothing.
        If Not Me.disposedValue Then
            If disposing Then
                If _spotInformations IsNot Nothing Then
                    _spotInformations.Dispose()
                    _spotInformations = Nothing
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Visual Basic fügt diesen Code hinzu, um das Dispose-Muster richtig zu implementieren.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Ändern Sie diesen Code nicht. Fügen Sie Bereinigungscode in Dispose(ByVal disposing As Boolean) weiter oben ein.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

#Region "Members"

    ''' <summary>
    ''' These fields are protected so that derived classes and ParseSaveStream can fill them
    ''' directly.
    ''' </summary>
    Protected _internalChipName As String
    Protected _chipName As String
    Protected _chipId As String
    Protected _chipLotNumber As String
    Protected _firstDockDate As Date
    Protected _lastModificationDate As Date
    Protected _lastUseDate As Date
    Protected _immobilizedWithIfc As String
    Protected _immobilizedWithIfcDescription As String
    Protected _numberOfFlowCells As Integer
    Protected _numberOfSpotsPerFlowCell As Integer
    Protected _spotInformations As SpotInformationItemCollectionBase

    ''' <summary>
    ''' GetSaveStream spells these keys as literals, so both must be changed together for a saved
    ''' stream to parse back.
    ''' </summary>
    Protected Const _KEY_CHIPID As String = "Id"
    Protected Const _KEY_CHIPNAME As String = "Name"
    Protected Const _KEY_CHIPDISPLAY As String = "DisplayName"
    Protected Const _KEY_LOTNO As String = "LotNo"
    Protected Const _KEY_FIRSTDOCKDATE As String = "FirstDockDate"
    Protected Const _KEY_IFC As String = "IFC"
    Protected Const _KEY_IFCDESC As String = "IFCDesc"
    Protected Const _KEY_NOFCS As String = "NoFcs"
    Protected Const _KEY_NOSPOTS As String = "NoSpots"
    Protected Const _KEY_LASTMODTIME As String = "LastModTime"
    Protected Const _KEY_LASTUSETIME As String = "LastUseTime"

#End Region

End Class
