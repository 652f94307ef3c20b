Imports System.Text

''' ----------------------------------------------------------------------------
''' Project	: DataManager
''' Class	: DataManagerBase
''' 
''' ----------------------------------------------------------------------------
''' <summary>
''' Provides a common interface for accessing the data management functions.
''' </summary>
''' ----------------------------------------------------------------------------
Public MustInherit Class DataManagerBase
    Implements System.IDisposable

#Region "Private Members"
    ''' <summary>List of cycles.</summary>
    Protected _cycles As CycleItemCollectionBase

    ''' <summary>Holds the result file information.</summary>
    Protected _resultFileInformation As ResultFileInformationItemBase

    ''' <summary>Holds the method object.</summary>
    Protected _method As MethodBase

    ''' <summary>
    ''' List of EnvironmentVariablesItems, holding Name-value pairs
    ''' </summary>
    Protected _environmentVariables As EnvironmentVariableItemCollectionBase

    ''' <summary>
    ''' List of AppDataStreamsItems, holding Name-value pairs
    ''' </summary>
    Protected _appDataStreams As AppDataStreamItemCollectionBase

#End Region

#Region "Public Properties"
    ''' <summary>
    ''' A list of CycleItemCollection objects.
    ''' </summary>
    Public ReadOnly Property Cycles() As CycleItemCollectionBase
        Get
            Return _cycles
        End Get
    End Property

    ''' <summary>
    ''' A list of EnvironmentVariableItemCollection objects.
    ''' </summary>
    Public ReadOnly Property EnvironmentVariables() As EnvironmentVariableItemCollectionBase
        Get
            Return _environmentVariables
        End Get
    End Property

    ''' <summary>
    ''' A list of AppDataStreamsCollection objects.
    ''' </summary>
    Public ReadOnly Property AppDataStreams() As AppDataStreamItemCollectionBase
        Get
            Return _appDataStreams
        End Get
    End Property

    ''' <summary>
    ''' Returns the collection of FileTag items.
    ''' </summary>
    Public ReadOnly Property FileTags() As FileTagItemCollectionBase
        Get
            ' Throws NullReferenceException when no result file information is set, for example
            ' after Dispose.
            Return _resultFileInformation.FileTags
        End Get
    End Property

    ''' <summary>
    ''' Returns the result file information object.
    ''' </summary>
    Public ReadOnly Property ResultFileInformation() As ResultFileInformationItemBase
        Get
            Return _resultFileInformation
        End Get
    End Property

    ''' <summary>
    ''' Access to the method object.
    ''' </summary>
    ''' <remarks>This property is NOTHING if the data do not
    ''' contain a method, or the method contained is corrupted.</remarks>
    Public ReadOnly Property Method() As MethodBase
        Get
            Return _method
        End Get
    End Property
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Gets the area point current dataset in the report table format.
    ''' </summary>
    Public Function GetAreaPointTable() As StringBuilder
        Dim str As New StringBuilder
        Dim headerList As New Specialized.StringCollection

        headerList.Add("Cycle")
        Return str
    End Function

    ''' <summary>
    ''' Gets a list of report point columns.
    ''' </summary>
    ''' <param name="excludeList">List of columns to exclude.</param>
    ''' <param name="renameList">List re-name columns.</param>
    ''' <returns>List of columns appropriate for the report point table.</returns>
    ''' <remarks>Keywords may not contain invalid column characters,
    ''' %, $ or # in the end of the name, otherwise conflict will occure.</remarks>
    Protected Function GetReportPointTableColumns(ByVal excludeList As Specialized.StringCollection, ByVal renameList As Specialized.StringDictionary) As Specialized.StringCollection
        Dim userKeywordNames As Specialized.StringCollection
        Dim keywordList As New Specialized.StringCollection
        userKeywordNames = New Specialized.StringCollection
        ' The fixed columns come first, in this order. User keyword columns are appended after
        ' them.
        keywordList.Add("Cycle")
        keywordList.Add(SystemKeywords.Fc.ToString)
        keywordList.Add(SystemKeywords.Aprog.ToString)
        keywordList.Add(SystemKeywords.DiodeRow.ToString)
        keywordList.Add("Time")
        keywordList.Add("Window")
        keywordList.Add("AbsResp")
        keywordList.Add("SD")
        keywordList.Add("Slope")
        keywordList.Add("LRSD")
        keywordList.Add("Quality")
        keywordList.Add("Baseline")
        keywordList.Add("RelResp")
        keywordList.Add("Id")
        keywordList.Add("Min")
        keywordList.Add("Max")
        Dim found As Boolean
        ' Keyword names are gathered from every cycle, in cycle-number order. A name is added only
        ' the first time it is seen across all cycles.
        For Each cycle As CycleItemBase In _cycles
            userKeywordNames = GetKeywordNames(cycle)
            For Each newString As String In userKeywordNames
                found = False
                For Each label As String In keywordList
                    ' Case-insensitive match, so a user keyword "slope" is dropped in favour of
                    ' the built-in "Slope" column. Among user keywords, the first spelling found
                    ' is kept.
                    If String.Compare(label, newString, True) = 0 Then
                        found = True
                        Exit For
                    End If
                Next
                If Not found Then
                    keywordList.Add(newString)
                End If
            Next
        Next
        Dim lst As New Specialized.StringCollection
        For Each column As String In keywordList
            ' StringCollection.Contains is case-sensitive. StringDictionary keys are stored
            ' lower-case, so rename lookups ignore case.
            If (excludeList Is Nothing OrElse Not excludeList.Contains(column)) Then
                If (renameList IsNot Nothing AndAlso renameList.ContainsKey(column)) Then
                    lst.Add(renameList(column))
                Else
                    lst.Add(column)
                End If
            End If
        Next
        Return lst
    End Function

    ''' <summary>
    ''' Gets the keyword names (from current cycle).        
    ''' </summary>
    ''' <remarks>If keywords are written in different cases, like Dif1 and dif1,
    ''' only the first one is used.</remarks>
    Private Function GetKeywordNames(ByVal cycle As CycleItemBase) As Specialized.StringCollection

        Dim retColumnNames As Specialized.StringCollection
        Dim colNamesHash As New Hashtable


        Dim nameTmp As DictionaryEntry

        retColumnNames = New Specialized.StringCollection()

        ' Expects Windows, Curves and KeyWords to be set on every cycle. A cycle whose Windows is
        ' Nothing throws NullReferenceException here.
        For Each win As WindowItemBase In cycle.Windows
            For Each curve As CurveItemBase In win.Curves
                For Each kw As KeywordItemBase In curve.KeyWords
                    ' Uses upper-case keys so that "Dif1" and "dif1" fold into one entry. The
                    ' value keeps the first spelling seen.
                    If Not colNamesHash.ContainsKey(kw.Key.ToUpper) Then
                        colNamesHash.Add(kw.Key.ToUpper, kw.Key)
                    End If
                Next
            Next
        Next

        ' Hashtable order is unspecified, so the user columns do not follow the keywords' order
        ' within a curve.
        For Each nameTmp In colNamesHash
            retColumnNames.Add(nameTmp.Value.ToString())
        Next

        Return retColumnNames

    End Function


    ''' <summary>
    ''' Returns Tab delimited table filled with all report
    ''' point data. Contains all System keywords as well
    ''' as used defined ones.
    ''' </summary>
    ''' <param name="formatProvider">
    ''' Specifies the culture to use in the export. Default is CultureInfo.InvariantCulture.
    ''' </param>
    ''' <returns>Report table as StringBuilder.</returns>
    Public Function GetReportPointTable(Optional ByVal formatProvider As IFormatProvider = Nothing) As StringBuilder
        ' Passing Nothing for both lists exports every column under its own name.
        Return GetReportPointTable(Nothing, Nothing, formatProvider)
    End Function

    ''' <summary>
    ''' Returns Tab delimited table filled with all report
    ''' point data. Contains all System keywords as well
    ''' as used defined ones.
    ''' </summary>
    ''' <param name="excludeList">List of columns to exclude.</param>
    ''' <param name="renameList">List re-name columns.</param>
    ''' <returns>Report table as StringBuilder.</returns>
    Public Function GetReportPointTable(ByVal excludeList As Specialized.StringCollection, ByVal renameList As Specialized.StringDictionary, Optional ByVal formatProvider As IFormatProvider = Nothing) As StringBuilder
        Dim report As New StringBuilder
        Dim columns As New Specialized.StringCollection
        Dim usedColumns As New Specialized.StringCollection
        Dim header As String
        Dim count As Integer

        ' Defaults to invariant formatting, so 1.5 is written as "1.5", never "1,5", whatever the
        ' thread culture.
        If formatProvider Is Nothing Then
            formatProvider = Globalization.NumberFormatInfo.InvariantInfo
        End If

        ' Columns are fetched without the lists, because exclude and rename must match the header
        ' after the trailing "#" is stripped below.
        columns = GetReportPointTableColumns(Nothing, Nothing)

        ' Write out the headers and store used columns.
        count = 1
        For Each column As String In columns
            header = column
            ' For example, column "Conc#" gets the header "Conc" but is still looked up under
            ' "Conc#" through usedColumns.
            If column.EndsWith("#") Then
                header = column.Substring(0, column.Length - 1)
            End If
            If (excludeList IsNot Nothing AndAlso excludeList.Contains(header)) Then
                Continue For
            End If
            If (renameList IsNot Nothing AndAlso renameList.ContainsKey(header)) Then
                header = renameList(header)
            End If
            ' count is the position among the columns written so far. It puts a tab before every
            ' header except the first.
            If count > 1 Then
                report.Append(ControlChars.Tab)
            End If
            report.Append(header)
            usedColumns.Add(column)
            count += 1
        Next
        ' Rows end with LF only, not CRLF.
        report.Append(ControlChars.Lf)

        ' Add the report table data.
        For Each cycle As CycleItemBase In _cycles
            ' Writes one row per report point, ordered by cycle, window, curve, then report point.
            For Each win As WindowItemBase In cycle.Windows
                For Each curve As CurveItemBase In win.Curves
                    For Each rp As ReportPointItemBase In curve.ReportPoints
                        count = 1
                        For Each column As String In usedColumns
                            Try
                                If count > 1 Then
                                    report.Append(ControlChars.Tab)
                                End If
                                ' The match is case-sensitive. Columns with no Case here,
                                ' including the Aprog and DiodeRow names, are read from the curve
                                ' keywords under Case Else.
                                Select Case column
                                    Case "Cycle"
                                        report.Append( _
                                            rp.Curve.Window.Cycle.CycleNumber.ToString( _
                                            formatProvider))
                                    Case "Fc"
                                        report.Append(rp.Curve.FlowCell)
                                    Case "Window"
                                        report.Append(rp.Window.ToString( _
                                            formatProvider))
                                    Case "Time"
                                        report.Append(rp.Time.ToString( _
                                            formatProvider))
                                    Case "AbsResp"
                                        ' An invalid report point writes "N/A" in place of the
                                        ' number. RelResp is gated by its own validity flag
                                        ' instead.
                                        If rp.IsValid Then
                                            report.Append(rp.AbsoluteResponse.ToString( _
                                            formatProvider))
                                        Else
                                            report.Append("N/A")
                                        End If
                                    Case "RelResp"
                                        If rp.IsRelativeResponseValid Then
                                            report.Append(rp.RelativeResponse.ToString( _
                                            formatProvider))
                                        Else
                                            report.Append("N/A")
                                        End If
                                    Case "SD"
                                        If rp.IsValid Then
                                            report.Append(rp.SD.ToString( _
                                            formatProvider))
                                        Else
                                            report.Append("N/A")
                                        End If
                                    Case "Slope"
                                        If rp.IsValid Then
                                            report.Append(rp.Slope.ToString( _
                                            formatProvider))
                                        Else
                                            report.Append("N/A")
                                        End If
                                    Case "LRSD"
                                        If rp.IsValid Then
                                            report.Append(rp.LRSD.ToString( _
                                            formatProvider))
                                        Else
                                            report.Append("N/A")
                                        End If
                                    Case "Quality"
                                        report.Append(IIf(rp.SignalQuality, "Ok", "Bad"))
                                    Case "Baseline"
                                        report.Append(IIf(rp.IsBaseline, "Yes", "No"))
                                    Case "Id"
                                        report.Append(rp.Name)
                                    Case "Min"
                                        If rp.IsValid Then
                                            report.Append(rp.Min.ToString( _
                                            formatProvider))
                                        Else
                                            report.Append("N/A")
                                        End If
                                    Case "Max"
                                        If rp.IsValid Then
                                            report.Append(rp.Max.ToString( _
                                            formatProvider))
                                        Else
                                            report.Append("N/A")
                                        End If
                                    Case Else
                                        ' A column name gathered from any curve may be missing
                                        ' from this curve.
                                        If rp.Curve.KeyWords.ContainsKey(column) Then
                                            ' Keywords ending in # are numeric; format them
                                            ' with the requested format provider.
                                            Dim newValue As Double
                                            ' "#" keywords hold invariant-culture numbers.
                                            ' NumberStyles.Number also accepts thousands
                                            ' separators, so "1,234.5" reads as 1234.5. Text that
                                            ' fails to parse is written unchanged.
                                            If column.EndsWith("#") AndAlso _
                                                    Double.TryParse( _
                                                    rp.Curve.KeyWords(column).Value, _
                                                    Globalization.NumberStyles.Number, _
                                                    Globalization.NumberFormatInfo.InvariantInfo, _
                                                    newValue) Then
                                                ' Re-formatted with the export culture. For example,
                                                ' a stored "0.25" becomes "0,25" under a culture
                                                ' that uses a comma.
                                                report.Append(newValue.ToString(formatProvider))
                                            Else
                                                report.Append( _
                                                rp.Curve.KeyWords(column).Value)
                                            End If
                                        Else
                                            ' For all other keywords just add a space.
                                            ' No value present.
                                            report.Append(" ")
                                        End If
                                End Select
                            Catch ex As Exception
                                ' A failing cell writes "N/A" and the row continues. Its leading
                                ' tab was already appended, so the row keeps its column count.
                                report.Append("N/A")
                            End Try
                            count += 1
                        Next       ' end of columns
                        report.Append(ControlChars.Lf)
                    Next           ' end of report_points.
                Next               ' end of curves
            Next                   ' end of windows
        Next                       ' end of cycles
        Return report
    End Function
#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean = False		' To detect redundant calls

    ''' <summary>
    ''' This code added by Visual Basic to correctly implement the disposable pattern.
    ''' </summary>
    ''' <param name="disposing">Indicates whether the object is being disposed.</param>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' The manager owns all five members. Each is disposed and cleared, so a repeated
                ' Dispose finds Nothing and does no work.
                If _cycles IsNot Nothing Then
                    _cycles.Dispose()
                    _cycles = Nothing
                End If

                If _resultFileInformation IsNot Nothing Then
                    _resultFileInformation.Dispose()
                    _resultFileInformation = Nothing
                End If

                If _method IsNot Nothing Then
                    _method.Dispose()
                    _method = Nothing
                End If

                If _environmentVariables IsNot Nothing Then
                    _environmentVariables.Dispose()
                    _environmentVariables = Nothing
                End If

                If _appDataStreams IsNot Nothing Then
                    _appDataStreams.Dispose()
                    _appDataStreams = Nothing
                End If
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
End Class
