' Holds chip metadata and its spot information, read from a result block through keyed chip-data
' queries or from a "Chip" stream of an evaluation file, and saved back to that stream. The _empty
' flag records whether a load found chip data, and saving is skipped while it is set. Spot loading
' takes the flow-cell and spots-per-cell counts, so those counts are read before the spot
' collection is filled.
Option Strict On
Option Explicit On 
Imports System.Globalization
Imports Solrato.Data.DataManagementBase

Public Class ChipInformation
    Inherits ChipInformationBase

    Friend Sub New()
        _spotInformations = New SpotInformationItemCollection(Me)
        _empty = True
    End Sub

    ''' <summary>
    ''' True from construction until a load supplies chip data; exposed as Empty.
    ''' </summary>
    Private _empty As Boolean

    ''' <summary>
    ''' Sizes its buffer with a first zero-length call. A result of 0 means no value and returns ""
    ''' without a second call; otherwise a buffer of RC+1 chars is filled and cut to RC characters.
    ''' </summary>
    Private Function GetResultFileChipInformation(ByVal resultBlockHandle As Integer, ByVal informationKey As Integer) As String
        Dim RC As Integer
        Dim ChipInfo As String = ""
        RC = dRFGetChipData(resultBlockHandle, 1, informationKey, ChipInfo, 0)
        If RC < 0 Then
            Throw New BDataException(RC, "dRFGetChipData")
        End If
        If RC = 0 Then
            Return ""
        End If
        ChipInfo = New String(ControlChars.NullChar, RC + 1)
        RC = dRFGetChipData(resultBlockHandle, 1, informationKey, ChipInfo, ChipInfo.Length)
        If RC < 0 Then
            Throw New BDataException(RC, "dRFGetChipData")
        End If
        Return ChipInfo.Substring(0, RC)
    End Function

    Friend Sub OpenResultFile(ByVal resultBlockHandle As Integer)
        Dim Value As Integer
        Dim Info As String = ""

        Dim RC As Integer

        ' RC -74 is tolerated without throwing, and Value, which starts at 0, then decides whether
        ' the chip is treated as empty.
        RC = dRFGetInfo(resultBlockHandle, 10, Value)
        If RC < 0 AndAlso RC <> -74 Then
            Throw New BDataException(RC, "dRFGetInfo")
        End If
        If Value = 0 Then
            _empty = True
        Else
            _internalChipName = GetResultFileChipInformation(resultBlockHandle, 1)
            _chipName = GetResultFileChipInformation(resultBlockHandle, 2)
            _chipId = GetResultFileChipInformation(resultBlockHandle, 3)
            _chipLotNumber = GetResultFileChipInformation(resultBlockHandle, 4)

            _chipName = GetResultFileChipInformation(resultBlockHandle, 2)
            ' Dates are read as OLE Automation numbers in invariant-culture text, so "1.5" means
            ' noon on the day after that format's base date whatever the machine's locale.
            _firstDockDate = Date.FromOADate(Double.Parse(GetResultFileChipInformation(resultBlockHandle, 5), NumberStyles.Float, NumberFormatInfo.InvariantInfo))
            _lastUseDate = Date.FromOADate(Double.Parse(GetResultFileChipInformation(resultBlockHandle, 11), NumberStyles.Float, NumberFormatInfo.InvariantInfo))
            _lastModificationDate = Date.FromOADate(Double.Parse(GetResultFileChipInformation(resultBlockHandle, 10), NumberStyles.Float, NumberFormatInfo.InvariantInfo))
            _immobilizedWithIfc = GetResultFileChipInformation(resultBlockHandle, 6)
            _immobilizedWithIfcDescription = GetResultFileChipInformation(resultBlockHandle, 7)
            _numberOfFlowCells = Integer.Parse(GetResultFileChipInformation(resultBlockHandle, 8))
            _numberOfSpotsPerFlowCell = Integer.Parse(GetResultFileChipInformation(resultBlockHandle, 9))
            SpotInformations.ResultFileOpen(resultBlockHandle, _numberOfFlowCells, _numberOfSpotsPerFlowCell)
            _empty = False
        End If
    End Sub

    Friend Sub SaveEvaluationFile(ByVal storageHandle As Integer)
        If _empty Then Return
        SaveStream(storageHandle, "Chip", GetSaveStream(False))
    End Sub

    Friend Sub OpenEvaluationFile(ByVal storageHandle As Integer)
        Dim Stream As String = ""
        ' A missing "Chip" stream marks the object as empty instead of failing.
        If Not LoadStream(storageHandle, "Chip", Stream) Then
            _empty = True
            Return
        End If
        ParseSaveStream(Stream)
        ' Runs after ParseSaveStream and passes the count fields as they stand at that point, so
        ' the spot parse depends on this order.
        SpotInformations.ParseSaveStream(Stream, _numberOfFlowCells, _numberOfSpotsPerFlowCell)
        _empty = False
    End Sub

    Public ReadOnly Property SpotInformations() As SpotInformationItemCollection
        Get
            Return CType(_spotInformations, SpotInformationItemCollection)

        End Get
    End Property

    Public ReadOnly Property Empty() As Boolean
        Get
            Return _empty
        End Get
    End Property

End Class
