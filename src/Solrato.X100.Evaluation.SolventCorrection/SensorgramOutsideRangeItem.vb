Imports Solrato.X100.Evaluation.SensorgramCommon

''' -----------------------------------------------------------------------------
''' Project	 : SolventCorrection
''' Class	 : SensorgramOutsideRangeItem
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' Represents a curve which has a solvent correction curve with the same name,
''' but constants out of range.
''' </summary>
''' <remarks>
''' Is not serialized or cloned.
''' </remarks>
''' -----------------------------------------------------------------------------
Friend Class SensorgramOutsideRangeItem
    Implements IComparable

    ''' <summary>
    ''' Field order matches the three columns written by DisplayInGrid and the three parts
    ''' joined by Save.
    ''' </summary>
    Private _fileIndex As Integer
    Private _cycleNumber As Integer
    Private _curveName As String

    ''' <summary>
    ''' Splits the fields in the text used for storing in the session. The curve name must not
    ''' contain this character, or the text cannot be read back.
    ''' </summary>
    Private Const _SEPARATOR As String = "|"

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Constructor. Initiates instance of the SensorgramOutsideRangeItem.
    ''' </summary>
    ''' <param name="settings">String containing fileIndex, cycleNumber and curveName</param>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Friend Sub New(ByVal settings As String)
        ' Parses text written by Save. For "2|5|Fc2", separator1 is 1 and separator2 is 3,
        ' giving file index 2, cycle 5 and curve name "Fc2".
        Dim separator1 As Integer = settings.IndexOf(_SEPARATOR)
        ' LastIndexOf is used so that the cycle is the part between the first and last
        ' separator. A "|" inside the curve name would shift this split.
        Dim separator2 As Integer = settings.LastIndexOf(_SEPARATOR)
        ' Throws if there is no separator or if the parts are not integers.
        _fileIndex = Integer.Parse(settings.Substring(0, separator1))
        _cycleNumber = Integer.Parse(settings.Substring(separator1 + 1, separator2 - separator1 - 1))
        _curveName = settings.Substring(separator2 + 1)

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Constructor. Initiates instance of the SensorgramOutsideRangeItem.
    ''' </summary>
    ''' <param name="fileIndex">Integer which determines which file in the
    '''  list of files the item belongs to</param>
    ''' <param name="cycleNumber">integer cycle number</param>
    ''' <param name="curveName">String curve name</param>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Friend Sub New(ByVal fileIndex As Integer, ByVal cycleNumber As Integer, ByVal curveName As String)
        _fileIndex = fileIndex
        _cycleNumber = cycleNumber
        _curveName = curveName

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Displays information in grid.
    ''' </summary>
    ''' <param name="grid">Grid in which data is shown.</param>
    ''' <param name="rowIndex">Row in grid where data will be displayed.</param>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Friend Sub DisplayInGrid(ByVal grid As Syncfusion.Windows.Forms.Grid.GridControl, ByVal rowIndex As Integer)
        ' Fills only columns 2 to 4 of the row. Column 1 is left as the grid has it.
        With grid
            .Item(rowIndex, 2).CellValue = _fileIndex
            .Item(rowIndex, 3).CellValue = _cycleNumber
            .Item(rowIndex, 4).Text = _curveName
        End With

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Saves information in String, to be used when storing object in session.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Friend Function Save() As String
        ' Written as fileIndex|cycleNumber|curveName, which is the form the string constructor
        ' expects.
        Return _fileIndex & _SEPARATOR & _cycleNumber & _SEPARATOR & _curveName

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Compares objects based on curve name, file index or cycle number.
    ''' </summary>
    ''' <param name="obj">SensorgramOutsideRangeItem to which curve is compared.</param>
    ''' <returns>Result of comparision.</returns>
    ''' <remarks>
    '''  Compares first by fileIndexes, then by cycles and by curve names 
    '''  if other items fails. Is used to keep sensorgrams from one file
    ''' shown in grid in the order they are evaluated. Is called during import of files, 
    ''' so can not used evaluation curve info from ResultsSharedData (in charge of in 
    ''' import of files so no evaluate results).
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        ' obj must be a non-null SensorgramOutsideRangeItem. Any other type throws on the
        ' cast.
        Dim comparedItem As SensorgramOutsideRangeItem = CType(obj, SensorgramOutsideRangeItem)
        Dim result As Integer

        ' Only the first field that differs decides the order, so items sort by file, then by
        ' cycle, then by curve name.
        If _fileIndex <> comparedItem._fileIndex Then
            result = _fileIndex.CompareTo(comparedItem._fileIndex)
        ElseIf _cycleNumber <> comparedItem._cycleNumber Then
            result = _cycleNumber.CompareTo(comparedItem._cycleNumber)
        Else
            ' String.CompareTo uses the current culture, so the order of names can vary with
            ' the culture. Throws if this curve name is Nothing.
            result = _curveName.CompareTo(comparedItem._curveName)
        End If

        Return result
    End Function
End Class
