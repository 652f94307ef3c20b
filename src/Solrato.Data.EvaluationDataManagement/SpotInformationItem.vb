' Reads the immobilization data of one chip spot from a result block and hands its saving to the
' base class. Each value is fetched with the same two-call pattern on dRFGetChipSpotData, and
' errors come back as negative status codes rather than exceptions. Ligand level, immobilization
' date and immobilization result file are read only when a ligand name exists; the comment is
' always read.
Option Explicit On 

Imports Solrato.Data.DataManagementBase

Public Class SpotInformationItem
    Inherits SpotInformationItemBase

    ''' <summary>
    ''' This field is Shared, so each constructor call overwrites the value seen by every
    ''' SpotInformationItem, not only by the new one.
    ''' </summary>
    Protected Shared _moreThanOneSpotPerFlowCell As Boolean

#Region "Constructor"
    Friend Sub New(ByVal chipInfo As ChipInformation, _
                   ByVal flowCellNumber As Integer, _
                   ByVal spotNumber As Integer, _
                   ByVal moreThanOneSpotPerFlowCell As Boolean)

        MyBase.New(chipInfo, flowCellNumber, spotNumber)

        _moreThanOneSpotPerFlowCell = moreThanOneSpotPerFlowCell
    End Sub
#End Region

    ''' <summary>
    ''' Reads item codes 1 (ligand name), 2 (ligand level), 3 (immobilization date), 5
    ''' (immobilization result file) and 4 (comment). A negative status stops reading and is
    ''' returned, leaving the fields not yet read unchanged. After a complete read the function ends
    ''' without Return and so yields the Integer default 0.
    ''' </summary>
    Friend Function ResultFileOpen(ByVal resultBlockHandle As Integer) As Integer
        Dim s As String = ""
        Dim num As Integer
        Dim status As Integer

        ' The call with length 0 gives the size, and the buffer is then num + 1 spaces but at
        ' least 10. So num = 3 gives 10, num = 24 gives 25, and a negative num also gives 10.
        num = BData2.dRFGetChipSpotData(resultBlockHandle, 1, _flowCellNumber, _spotNumber, 1, s, 0)
        s = Space(Math.Max(10, num + 1))
        status = BData2.dRFGetChipSpotData(resultBlockHandle, 1, _flowCellNumber, _spotNumber, 1, s, Len(s))
        If status = -74 Then
            _ligandName = ""
        ElseIf status < 0 Then
            Return status
        Else
            _ligandName = s.Substring(0, status)
        End If

        If _ligandName.Length > 0 Then
            num = BData2.dRFGetChipSpotData(resultBlockHandle, 1, _flowCellNumber, _spotNumber, 2, s, 0)
            s = Space(Math.Max(10, num + 1))
            status = BData2.dRFGetChipSpotData(resultBlockHandle, 1, _flowCellNumber, _spotNumber, 2, s, Len(s))
            ' For level and date, -74 is tolerated as a missing value (NaN or the default Date);
            ' for items 5 and 4 below, any negative status is returned.
            If status = -74 Then
                _ligandLevel = Double.NaN
            ElseIf status < 0 Then
                _ligandLevel = Double.NaN
                Return status
            Else
                _ligandLevel = Double.Parse(s.Substring(0, status), Globalization.NumberStyles.Float, Globalization.NumberFormatInfo.InvariantInfo)
            End If

            num = BData2.dRFGetChipSpotData(resultBlockHandle, 1, _flowCellNumber, _spotNumber, 3, s, 0)
            s = Space(Math.Max(10, num + 1))
            status = BData2.dRFGetChipSpotData(resultBlockHandle, 1, _flowCellNumber, _spotNumber, 3, s, Len(s))
            If status = -74 Then
                _immobilizationDate = New Date()
            ElseIf status < 0 Then
                _immobilizationDate = New Date()
                Return status
            Else
                Dim oaDate As Double = Double.Parse(s.Substring(0, status), Globalization.NumberStyles.Float, Globalization.NumberFormatInfo.InvariantInfo)
                _immobilizationDate = Date.FromOADate(oaDate)
            End If

            num = BData2.dRFGetChipSpotData(resultBlockHandle, 1, _flowCellNumber, _spotNumber, 5, s, 0)
            s = Space(Math.Max(10, num + 1))
            status = BData2.dRFGetChipSpotData(resultBlockHandle, 1, _flowCellNumber, _spotNumber, 5, s, Len(s))
            If status < 0 Then
                Return status
            End If
            _immobilizationResultFile = s.Substring(0, status)
        Else
            ' Without a ligand name the level is 0, whereas a ligand whose level is missing gets
            ' NaN.
            _ligandLevel = 0
            _immobilizationDate = New Date()
            _immobilizationResultFile = ""
        End If

        num = BData2.dRFGetChipSpotData(resultBlockHandle, 1, _flowCellNumber, _spotNumber, 4, s, 0)
        s = Space(Math.Max(10, num + 1))
        status = BData2.dRFGetChipSpotData(resultBlockHandle, 1, _flowCellNumber, _spotNumber, 4, s, Len(s))
        If status < 0 Then
            Return status
        End If
        _immobilizationComment = s.Substring(0, status)
        ' The comment and the molecular weight field are passed to ExtractLigandMolecularWeight.
        ExtractLigandMolecularWeight(_immobilizationComment, _ligandMolecularWeight)
    End Function

    Friend Function GetSaveStream() As String
        Return MyBase.GetSaveStream(False)
    End Function
End Class
