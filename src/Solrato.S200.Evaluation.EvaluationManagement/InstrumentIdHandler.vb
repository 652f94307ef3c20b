' Keeps a map from result-file number to instrument ID string. The map is filled in one of two
' ways: from a DataReader for files 1 through its file count, or by parsing the XML that ToStream
' produces. ToStream writes an instrumentIds root element with one id child per entry. Each child
' holds the ID as CDATA and the file number as an attribute formatted with invariant culture, so
' Open(String) can parse it back the same way. Each Open replaces the whole map rather than
' merging into it.
Imports System.Globalization
Imports System.Xml
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Data.DataManagementBase
Imports Solrato.XmlManagement

'
' This class manages the Instrument ID per result file:
' - Possibility to read the instrument ID from the data reader
' - Serialization to and from an XML stream
'
Friend Class InstrumentIdHandler

    Private Const _INSTRUMENT_IDS_SECTION As String = "instrumentIds"
    Private Const _ID_NODE As String = "id"
    Private Const _FILE_NUMBER_ATTRIBUTE As String = "fileNumber"

    Private _fileNumberToInstrumentIdMap As Generic.Dictionary(Of Integer, String)

    Public Sub New()
        MyBase.New()
        _fileNumberToInstrumentIdMap = New Generic.Dictionary(Of Integer, String)
    End Sub

    Default Public ReadOnly Property Item(ByVal fileNumber As Integer) As String
        Get
            Dim instrumentIdAsString As String = ""
            ' A file number that has no entry returns Nothing instead of throwing.
            If _fileNumberToInstrumentIdMap.TryGetValue(fileNumber, instrumentIdAsString) = True Then
                Return instrumentIdAsString
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property NumberOfResultFiles() As Integer
        Get
            ' Returns the largest key, not the entry count; with keys 1..N from the data reader
            ' these are equal. On an empty map, Max over Integer keys throws
            ' InvalidOperationException.
            Return _fileNumberToInstrumentIdMap.Max(Function(p) p.Key)
        End Get
    End Property

    Public Sub Open(ByVal stream As String)
        Dim instrumentId As New XmlSection(stream)
        ' The file number is parsed with invariant culture to match ToStream. Duplicate fileNumber
        ' attributes make ToDictionary throw.
        _fileNumberToInstrumentIdMap = instrumentId.GetChildNodes().OfType(Of XmlNode).Select(Function(n) New XmlSection(n)).ToDictionary( _
            Function(s) Integer.Parse(s.GetAttribute(_FILE_NUMBER_ATTRIBUTE).Value, NumberStyles.Integer, NumberFormatInfo.InvariantInfo), _
            Function(s) s.GetString())
    End Sub

    Public Sub Open(ByVal dataReader As DataReader)
        If (dataReader Is Nothing) Then
            Throw New ArgumentNullException("dataReader")
        End If

        ' A reader reporting zero files has nothing opened, so the map would stay empty.
        If (dataReader.NumberOfResultFiles = 0) Then
            Throw New ArgumentException("Data has not been opened.", "dataReader")
        End If

        ' File numbers are 1-based: three result files give keys 1, 2 and 3.
        _fileNumberToInstrumentIdMap = Enumerable.Range(1, dataReader.NumberOfResultFiles).ToDictionary(Function(n) n, _
            Function(n) dataReader.GetEnvironmentVariableValue(n, EnvironmentVariableKeys.InstrumentId))
    End Sub

    Public Function ToStream() As String
        Dim instrumentIds As New XmlSection("<" & _INSTRUMENT_IDS_SECTION & "></" & _INSTRUMENT_IDS_SECTION & ">")
        For Each pair As Generic.KeyValuePair(Of Integer, String) In _fileNumberToInstrumentIdMap
            Dim instrumentId As New XmlSection(instrumentIds.AddChildNode(_ID_NODE, pair.Value, XmlSectionValueNodeType.CData))
            instrumentId.AddAttribute(_FILE_NUMBER_ATTRIBUTE, pair.Key.ToString(NumberFormatInfo.InvariantInfo))
        Next
        Return instrumentIds.ToXml()
    End Function

    Public Sub Clear()
        ' After Clear, NumberOfResultFiles throws until Open fills the map again.
        _fileNumberToInstrumentIdMap.Clear()
    End Sub
End Class
