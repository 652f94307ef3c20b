' Keeps an ordered set of ModelFit objects and serves them through IKineticData. It also tracks
' the current fit, the selection, the annotations, the cut settings, the filter and the sort
' order. One constructor restores the collection from an XML section plus a binary reader. The
' other builds it from sample keys, creating a blank-subtracted curve set per key and collecting
' text about keys that fail. Save writes the same sections, in the same fit order, that the XML
' constructor reads. The FitsQuery overloads build lazy LINQ filters over the fits and the
' selection.
Imports System.Collections
Imports System.Linq
Imports System.Collections.Generic
Imports System.Text
Imports System.Xml
Imports Solrato.XmlManagement
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.X100.SharedModules.ExportToExcel
Imports Solrato.S200.Evaluation.Shared

Friend Class ModelFitCollection
    Inherits ObjectModel.Collection(Of ModelFit)
    Implements IKineticData
    Implements IDisposable

    ''' <summary>
    ''' These element names are shared by Save and the XML constructor; renaming one stops
    ''' previously saved sections from loading.
    ''' </summary>
    Private Const _SORT_HANDLER_SECTION As String = "sortHandler"
    Private Const _ALL_MESSAGES_NODE As String = "allMessages"
    Private Const _MODEL_FITS_SECTION As String = "modelFits"
    Private Const _MODEL_FIT_SECTION As String = "modelFit"
    Private Const _CURVE_SET_SECTION As String = "curveSet"
    Private Const _CURRENT_INDEX_NODE As String = "currentIndex"
    Private Const _ID_ATTRIBUTE As String = "id"
    Private Const _FILTER_SECTION As String = "filter"

    Private _sortHandler As ModelFitComparer
    ''' <summary>
    ''' Holds the failure text added by AddMessage. It is persisted as Base64 of its UTF-8 bytes.
    ''' </summary>
    Private _messageBuilder As New StringBuilder
    Private _current As ModelFit
    ''' <summary>
    ''' May be Nothing when there are no fits. MoveToVisible uses an empty array instead to mean
    ''' that nothing visible is selected.
    ''' </summary>
    Private _selection As ModelFit()
    Private _cutSettings As MasterCutSettings
    Private _annotations As List(Of Annotation)
    Private _filter As ModelFitFilter

#Region "properties"
    Public ReadOnly Property AllMessages() As String
        Get
            Return _messageBuilder.ToString
        End Get
    End Property

    Public Property Annotations() As List(Of Annotation) Implements IKineticData.Annotations
        Get
            Return _annotations
        End Get
        Set(ByVal value As List(Of Annotation))
            _annotations = value
        End Set
    End Property

    Public ReadOnly Property MarkerNames() As String() Implements IKineticData.MarkerNames
        Get
            ' Projects each annotation's Value in list order.
            Return (From m In _annotations Select m.Value).ToArray
        End Get
    End Property

    Public Property Current() As ModelFit Implements IKineticData.Current
        Get
            Return _current
        End Get
        Set(ByVal value As ModelFit)
            _current = value
        End Set
    End Property

    Public Property Selection() As IEnumerable(Of ModelFit) Implements IKineticData.Selection
        Get
            Return _selection
        End Get
        Set(ByVal value As IEnumerable(Of ModelFit))
            ' The sequence is copied into an array, so later changes to the source are not seen.
            ' Passing Nothing throws ArgumentNullException from ToArray.
            _selection = value.ToArray
        End Set
    End Property

    Public ReadOnly Property CutSettings() As MasterCutSettings Implements IKineticData.CutSettings
        Get
            Return _cutSettings
        End Get
    End Property

    Public ReadOnly Property Filter() As ModelFitFilter Implements IKineticData.Filter
        Get
            Return _filter
        End Get
    End Property
#End Region

#Region "constructor creates item"
    ''' <summary>
    ''' Used only through MyClass.New by the sample-key constructor. The XML constructor builds its
    ''' sort handler from the saved section instead.
    ''' </summary>
    Private Sub New()
        _sortHandler = New ModelFitComparer
    End Sub

    Public Sub New(ByVal section As XmlSection, ByVal names As ItemAndEvaluationName, ByVal columnDefinitionList As ColumnDefinitionList,
                   ByVal adjustmentSettings As IAdjustmentSettings, ByVal reader As System.IO.BinaryReader, ByVal dataReader As DataReader)

        With section
            _sortHandler = New ModelFitComparer(.GetSection(_SORT_HANDLER_SECTION), columnDefinitionList)
            ' Decodes the Base64 and UTF-8 form that Save writes for the message text.
            _messageBuilder.Append(System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(.GetString(_ALL_MESSAGES_NODE))))

            ' Annotations must exist before the fits are built, because each ModelFit below
            ' receives this list.
            _annotations = AnnotationHandler.CreateAnnotationsList(section)

            'create the model fits
            Dim counter As Integer = 1
            Dim id As Integer
            For Each node As XmlNode In .GetChildNodes(_MODEL_FITS_SECTION)
                Dim modelFitSection As XmlSection = Util.CreateSection(node)
                Dim attr As XmlAttribute = modelFitSection.GetAttribute(_ID_ATTRIBUTE)
                If attr IsNot Nothing Then
                    ' Parsed with invariant culture to match the invariant format Save writes.
                    ' When the attribute is missing, the 1-based node position is used, so the
                    ' third node without an id gets 3.
                    id = Integer.Parse(attr.Value, Globalization.NumberStyles.Integer, Globalization.NumberFormatInfo.InvariantInfo)
                Else
                    id = counter
                End If
                ' Every fit reads from the same binary reader in document order, so the fits must
                ' appear in the order Save wrote them.
                MyBase.Add(New ModelFit(id, modelFitSection, reader, names, adjustmentSettings, dataReader, Annotations))
                counter += 1
            Next

            're-create colors for curve sets created now.
            CurveColorSettings.ColorByConc(From m In Me Select m.CurveSet)

            'current and selection
            If .ContainsSetting(_CURRENT_INDEX_NODE) Then
                ' Only the saved position of the current fit is restored, and the selection
                ' becomes just that fit. An index outside 0 to Count-1 throws
                ' ArgumentOutOfRangeException.
                _current = Me.Item(.GetInteger(_CURRENT_INDEX_NODE))
                _selection = {_current}
            Else
                _current = Nothing
                _selection = Nothing
            End If

            ' The cut settings section is read unconditionally. A missing filter section falls
            ' back to a default filter.
            _cutSettings = New MasterCutSettings(.GetSection("cutSettings"))

            If .ContainsSetting(_FILTER_SECTION) Then
                _filter = New ModelFitFilter(.GetSection(_FILTER_SECTION))
            Else
                _filter = New ModelFitFilter()
            End If
        End With
    End Sub

    Public Sub New(ByVal dataReader As DataReader, ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal names As ItemAndEvaluationName,
                   ByVal adjustmentSettings As IAdjustmentSettings, ByVal thumbnailPlotType As ThumbnailPlotType,
                   ByVal sampleDictionaryKeys As IEnumerable(Of SampleMultipleRmaxKey), Optional ByVal methodSection As XmlSection = Nothing)

        ' MyClass.New calls this class's private constructor directly, giving a default sort
        ' handler.
        MyClass.New()

        If methodSection Is Nothing Then
            _annotations = AnnotationHandler.CloneAnnotaionList(AnnotationHandler.LocalAnnotations)
        Else
            _annotations = AnnotationHandler.CreateAnnotationsList(methodSection)
        End If

        Dim counter As Integer = 1

        Using enumerator As IEnumerator(Of SampleMultipleRmaxKey) = sampleDictionaryKeys.GetEnumerator
            Do While enumerator.MoveNext
                Dim key As SampleMultipleRmaxKey = enumerator.Current
                Dim message As String = Nothing
                ' Blanks are kept after subtraction here, unlike the default of CreateCurveSet.
                Dim curveset As CurveSetItem = CreateCurveSet(dataReader, mode, key, message, False)
                If curveset IsNot Nothing Then
                    Dim fileName As String = ""
                    ' A file number of -1 leaves the file name empty.
                    If key.FileNumber <> -1 Then 'Not assigned => combined Curve selected
                        fileName = dataReader.ResultFileName(key.FileNumber)
                    End If
                    ' The counter advances only when a curve set was created, so ids run 1 to
                    ' Count without gaps. For keys A, B and C where B fails, A gets 1 and C gets
                    ' 2.
                    MyBase.Add(New ModelFit(counter, key, mode, names, fileName, adjustmentSettings, thumbnailPlotType, curveset, methodSection))
                    counter += 1
                ElseIf Not String.IsNullOrEmpty(message) Then
                    AddMessage(key, message)
                End If
                ' Pending window messages are processed between keys.
                Application.DoEvents()
            Loop
        End Using

        'create colors for curve sets
        CurveColorSettings.ColorByConc(From m In Me Select m.CurveSet)

        'current and selection
        If Me.Count > 0 Then
            ' The first fit in key order becomes current and the only selected fit.
            _current = Me.Item(0)
            _selection = {_current}
        Else
            _current = Nothing
            _selection = Nothing
        End If

        If methodSection Is Nothing Then
            _cutSettings = New MasterCutSettings
        Else
            _cutSettings = New MasterCutSettings(methodSection.GetSection("cutSettings"))

            ' Each subset of every fit is cut to the method's ranges, but only when a method
            ' section is given and it has ranges.
            If _cutSettings.HasRanges Then
                For Each mf As ModelFit In Me
                    'cut master and details according to range
                    For Each ssi As SampleSubSetItem In mf.CurveSet
                        MasterCutSettings.CutMasterAndDetail(ssi, _cutSettings, Nothing)
                    Next
                Next
            End If 'If _cutSettings.HasRanges Then

        End If

        _filter = New ModelFitFilter()


    End Sub


#End Region

#Region "constructor reads item from XML"
#End Region

#Region "Save XML"

    ''' <summary>
    ''' Writes the sort order, the messages, the fits, the annotations, the current position, the
    ''' cut settings and the filter. Each fit also writes to the binary writer, in collection order.
    ''' </summary>
    Public Sub Save(ByVal section As XmlSection, ByVal writer As System.IO.BinaryWriter)
        Dim xmlDoc As XmlDocument = section.Document

        Dim thisSection As XmlSection = Util.CreateSection(_SORT_HANDLER_SECTION, xmlDoc)
        _sortHandler.Save(thisSection)
        section.AddChildSection(thisSection)
        section.AddChildNode(_ALL_MESSAGES_NODE, Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(Me.AllMessages)), XmlSectionValueNodeType.CDataNode)

        thisSection = Util.CreateSection(_MODEL_FITS_SECTION, xmlDoc)
        Using enumerator As IEnumerator(Of ModelFit) = Me.GetEnumerator
            Do While enumerator.MoveNext
                Dim mf As ModelFit = enumerator.Current
                Dim mfSection As XmlSection = Util.CreateSection(_MODEL_FIT_SECTION, xmlDoc)
                mfSection.AddAttribute(_ID_ATTRIBUTE, mf.ID.ToString(Globalization.NumberFormatInfo.InvariantInfo))
                mf.Save(mfSection, writer)
                thisSection.AddChildSection(mfSection)
            Loop
        End Using
        section.AddChildSection(thisSection)
        section.AddChildSection(AnnotationHandler.SaveAnnotations(Annotations, xmlDoc))

        'current and selection
        If _current IsNot Nothing Then
            ' The current fit is stored by its position at save time, which is what the XML
            ' constructor reads back. The selection is not stored.
            section.AddChildNode(_CURRENT_INDEX_NODE, Me.IndexOf(_current))
        End If

        thisSection = Util.CreateSection("cutSettings", xmlDoc)
        _cutSettings.Save(thisSection)
        section.AddChildSection(thisSection)

        thisSection = Util.CreateSection(_FILTER_SECTION, xmlDoc)
        _filter.Save(thisSection)
        section.AddChildSection(thisSection)

    End Sub

    Public Sub ExportToXML(ByRef section As XmlSection)
        Dim xmlDoc As XmlDocument = section.Document
        Using enumerator As IEnumerator(Of ModelFit) = Me.GetEnumerator
            Do While enumerator.MoveNext
                Dim mf As ModelFit = enumerator.Current
                Dim thisSection As XmlSection = Util.CreateSection(_CURVE_SET_SECTION, xmlDoc)
                ' Each fit exports into its own curveSet section appended to the caller's section.
                mf.ExportToXML(thisSection)
                section.AddChildSection(thisSection)
            Loop
        End Using
    End Sub
#End Region

#Region "Export to Excel"

    Public Sub ExportToExcel(ByVal workSheet As ExcelWorkSheet)
        Using enumerator As IEnumerator(Of ModelFit) = Me.GetEnumerator
            Do While enumerator.MoveNext
                enumerator.Current.ExportToExcel(workSheet)
                ' Two empty rows separate the blocks of consecutive fits.
                workSheet.InsertEmptyRows(2)
            Loop
        End Using
    End Sub

#End Region

#Region "Export to ICDDA"
    Public Sub ShareData(ByVal itemData As EvaluationItemData, ByVal className As String)
        Using enumerator As IEnumerator(Of ModelFit) = Me.GetEnumerator
            Do While enumerator.MoveNext
                enumerator.Current.ShareData(itemData, className)
            Loop
        End Using
    End Sub
#End Region

#Region "FitsQuery"
    ''' <summary>
    ''' Starts from a snapshot array of the fits. When isSelected is True the query uses the
    ''' selection; when False, all fits minus the selection, where Except also removes duplicates.
    ''' Each non-null flag then adds a Where filter that is checked when the result is enumerated.
    ''' Example: FitsQuery(True, True, False) yields included, flagged, unaccepted fits.
    ''' </summary>
    Public Function FitsQuery(Optional ByVal isIncluded As Boolean? = Nothing, Optional ByVal isFlagged As Boolean? = Nothing, Optional ByVal isAccepted As Boolean? = Nothing,
                              Optional ByVal isSelected As Boolean? = Nothing) As IEnumerable(Of ModelFit) Implements IKineticData.FitsQuery

        Dim query As IEnumerable(Of ModelFit) = Me.ModelFits
        If isSelected IsNot Nothing AndAlso CBool(isSelected) Then
            query = If(Me.Selection, Enumerable.Empty(Of ModelFit)())
        End If

        If isSelected IsNot Nothing AndAlso Not CBool(isSelected) Then
            query = Me.ModelFits.Except(If(Me.Selection, Enumerable.Empty(Of ModelFit)()))
        End If

        If isIncluded IsNot Nothing Then
            query = query.Where(Function(p) p.Included = CBool(isIncluded))
        End If

        If isFlagged IsNot Nothing Then
            query = query.Where(Function(p) p.IsFlagged = CBool(isFlagged))
        End If

        If isAccepted IsNot Nothing Then
            query = query.Where(Function(p) p.IsAccepted = CBool(isAccepted))
        End If

        Return query
    End Function

    ''' <summary>
    ''' Every ApplyTo flag set selects included, unaccepted fits: Flagged adds flagged ones, Cleared
    ''' adds unflagged ones, and Selected adds selected ones. The results are united and made
    ''' distinct. Example: Flagged Or Selected yields included, unaccepted fits that are flagged or
    ''' selected. No flags gives an empty result, and fitPending, when given, filters on FitPending.
    ''' </summary>
    Public Function FitsQuery(ByVal applyTo As ApplyTo, Optional fitPending As Boolean? = Nothing) As IEnumerable(Of ModelFit) Implements IKineticData.FitsQuery
        Dim query As IEnumerable(Of ModelFit) = Nothing
        If Util.HasFlag(applyTo, ApplyTo.Flagged) Then
            query = Me.FitsQuery(True, True, False)
        End If

        If Util.HasFlag(applyTo, ApplyTo.Cleared) Then
            Dim q As IEnumerable(Of ModelFit) = Me.FitsQuery(True, False, False)
            query = If(query Is Nothing, q, query.Union(q))
        End If

        If Util.HasFlag(applyTo, ApplyTo.Selected) Then
            Dim q As IEnumerable(Of ModelFit) = Me.FitsQuery(isIncluded:=True, isAccepted:=False, isSelected:=True)
            query = If(query Is Nothing, q, query.Union(q))
        End If

        If query Is Nothing Then
            query = Enumerable.Empty(Of ModelFit)()
        End If

        query = query.Distinct

        If fitPending IsNot Nothing Then
            If CBool(fitPending) Then
                query = query.Where(Function(p) p.FitPending)
            Else
                query = query.Where(Function(p) Not p.FitPending)
            End If
        End If
        Return query
    End Function

    Public Function FitsQuery(tableMode As TableMode) As IEnumerable(Of ModelFit) Implements IKineticData.FitsQuery
        ' The filter's query is narrowed further by tableMode in Util.FitsQuery.
        Return Util.FitsQuery(_filter.BuildQuery(Me), tableMode)
    End Function


#End Region

#Region "Create CurveSet"
    ''' <summary>
    ''' Builds one subset per curve name in the key's combination. The first subset that is empty or
    ''' fails blank subtraction ends the call: the curve set and that subset are disposed, message
    ''' is set, and Nothing is returned. On success message may still hold text from Init, but
    ''' callers only read it when Nothing comes back.
    ''' </summary>
    Private Shared Function CreateCurveSet(ByVal dataReader As DataReader, ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal key As SampleMultipleRmaxKey,
                                           ByRef message As String, Optional ByVal removeBlanksAfterBlankSubtraction As Boolean = True) As CurveSetItem

        Dim curveSet As New CurveSetItem
        curveSet.SetFileNumber(key.FileNumber)
        curveSet.SetLigandName(key.LigandName)
        curveSet.SetSampleName(key.SampleName)
        curveSet.SetTemperature(key.Temperature)

        For Each curveName As String In key.CurveNameCombination.Value
            Dim sampleDictionaryKey As SampleDictionaryKey = key.ToSampleDictionaryKey(curveName)
            Dim ssi As New SampleSubSetItem
            ssi.Init(sampleDictionaryKey, dataReader, message)

            If ssi.Count = 0 Then
                curveSet.Dispose()
                ssi.Dispose()
                If key.CurveNameCombination.Count > 1 Then
                    message = "One or more subsets do not contain any curves with non-zero sample concentration. Any curves with zero sample concentration will be available for blank subtraction of other curve sets."
                Else
                    message = "The curve set does not contain any curves with non-zero sample concentration. Any curves with zero sample concentration will be available for blank subtraction of other curve sets."
                End If
                Return Nothing 'missing sample
            End If

            Dim messageBS As String = ""
            ssi.PerformBlankSubtraction(messageBS, removeBlanksAfterBlankSubtraction)
            If Not String.IsNullOrEmpty(messageBS) Then
                curveSet.Dispose()
                ssi.Dispose()
                message = "Blank subtraction failed for the following curves:" & ControlChars.NewLine & messageBS
                Return Nothing 'missing blank
            End If

            curveSet.AddSampleSubSet(ssi)
        Next

        Return curveSet

    End Function

    Private Sub AddMessage(ByVal key As SampleMultipleRmaxKey, ByVal message As String)
        ' Do Not Add the name of the Combined Curve Set as Key.Value.CurveName could also be a "UND" curve.
        ' Keys are the same for the different ligands.
        With _messageBuilder
            ' Entries are separated by a blank line. The key text and the message are appended
            ' with no separator between them.
            If .Length > 0 Then
                .Append(ControlChars.NewLine)
                .Append(ControlChars.NewLine)
            End If
            .Append("Failed to create data set:")
            .Append(ControlChars.NewLine)
            .Append(key.ToMessage)
            .Append(message)
        End With
    End Sub

#End Region

#Region "implementation of IKineticData"
    Public ReadOnly Property ModelFitCount() As Integer Implements IKineticData.ModelFitCount
        Get
            Return Me.Count
        End Get
    End Property

    Public ReadOnly Property ModelFits() As ModelFit() Implements IKineticData.ModelFits
        Get
            ' Returns a new array on each call, so callers can enumerate it while the collection
            ' is sorted or changed.
            Return Me.ToArray
        End Get
    End Property

    Public Function HasExcludedOrUncheckedFits() As Boolean Implements IKineticData.HasExcludedOrUncheckedFits
        ' True when any fit is not Included.
        Return Me.Any(Function(m) Not m.Included)
    End Function

    Public Function ModelFitAtPos(ByVal index As Integer) As ModelFit Implements IKineticData.ModelFitAtPos
        Return Me.Item(index)
    End Function

    Public Sub Arrange(ByVal type As ColumnDefinition) Implements IKineticData.Arrange
        _sortHandler.ArrangeBy(type)
        ' Collection(Of T) built without a list argument wraps a List(Of T), which allows this
        ' in-place sort. Positions change, so a current-index value read earlier no longer points
        ' to the same fit.
        CType(Me.Items, List(Of ModelFit)).Sort(_sortHandler)
    End Sub

    Public Sub GetCurrentArrange(ByRef primaryType As ColumnDefinition, ByRef primaryIsAscending As Boolean,
                                 ByRef secondaryType As ColumnDefinition, ByRef secondaryIsAscending As Boolean) Implements IKineticData.GetCurrentArrange

        _sortHandler.GetCurrentArrange(primaryType, primaryIsAscending, secondaryType, secondaryIsAscending)
    End Sub

    Public Sub IncludeAllFits() Implements IKineticData.IncludeAllFits
        Using enumerator As IEnumerator(Of ModelFit) = Me.GetEnumerator
            Do While enumerator.MoveNext
                ' Only Rejected fits become Cleared; fits in other states are left alone.
                If enumerator.Current.FitStatus = FitStatus.Rejected Then
                    enumerator.Current.ChangeFitStatus(FitStatus.Cleared)
                End If
            Loop
        End Using

    End Sub

    Public Function ChangeSelectionsStatus(ByVal fitStatus As FitStatus) As IEnumerable(Of ModelFit) Implements IKineticData.ChangeSelectionsStatus
        Dim result As New List(Of ModelFit)
        If Me.Selection IsNot Nothing Then
            Using enumerator As IEnumerator(Of ModelFit) = Me.Selection.GetEnumerator
                Do While enumerator.MoveNext
                    Dim mf As ModelFit = enumerator.Current
                    ' A fit without results is skipped only when the target is Accepted. For
                    ' example, Rejected applies to every selected fit, while Accepted applies only
                    ' to those with results. The returned list holds the fits actually changed.
                    If mf.HasResults OrElse fitStatus <> fitStatus.Accepted Then
                        mf.ChangeFitStatus(fitStatus)
                        result.Add(mf)
                    End If
                Loop
            End Using
        End If
        Return result
    End Function

    Public Function ModelFitFromId(ByVal id As Integer) As ModelFit Implements IKineticData.ModelFitFromId
        ' Always throws NotSupportedException.
        Throw New NotSupportedException("This function is not supported in this implementation of IKineticData")
    End Function

    ''' <summary>
    ''' Moves the current fit and the selection onto the first fit the filter shows when they are
    ''' missing or hidden. If nothing is visible, the current fit becomes Nothing and the selection
    ''' an empty array. The result is True whenever either was reassigned; a missing current fit
    ''' with nothing visible leaves both unchanged and returns False.
    ''' </summary>
    Public Function MoveToVisible() As Boolean Implements IKineticData.MoveToVisible
        Dim firstModelFit As ModelFit = _filter.BuildQuery(Me).FirstOrDefault

        Dim hasVisible As Boolean = (firstModelFit IsNot Nothing)
        Dim changed As Boolean = False
        If Me.Current Is Nothing Then
            If hasVisible Then
                Me.Current = firstModelFit
                changed = True
            End If
        Else
            If Not _filter.IsVisible(Me.Current) Then
                If hasVisible Then
                    Me.Current = firstModelFit
                    changed = True
                Else
                    Me.Current = Nothing
                    changed = True
                End If
            End If
        End If 'Me.Current Is Nothing

        If Me.Selection Is Nothing Then
            If hasVisible Then
                Me.Selection = {firstModelFit}
                changed = True
            End If
        Else

            If Not Me.Selection.All(Function(m) _filter.IsVisible(m)) Then
                If hasVisible Then
                    Me.Selection = {firstModelFit}
                    changed = True
                Else
                    Me.Selection = New ModelFit() {}
                    changed = True
                End If
            End If
        End If 'Me.Selection Is Nothing

        Return changed
    End Function
#End Region

#Region "IDisposable Support"
    Private _disposedValue As Boolean 'To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me._disposedValue Then
            If disposing Then
                Using enumerator As IEnumerator(Of ModelFit) = Me.GetEnumerator
                    Do While enumerator.MoveNext
                        enumerator.Current.Dispose()
                    Loop
                End Using
            End If

            Me.Clear()
        End If
        Me._disposedValue = True
    End Sub


    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
