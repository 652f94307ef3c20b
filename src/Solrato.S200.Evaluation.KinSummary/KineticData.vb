' Gathers model fits from one or more evaluation files, opened read-only, into one sorted list for
' the kinetic summary. Each appended file gets its own EvaluationManager, and only screening items
' that have fits contribute. Each such fit becomes one or more ModelFit entries with sequential
' IDs. A kept file's manager and its exported XML properties are stored at the same index in two
' parallel lists. Mark records the current counts so that Sweep can later close the files and
' dispose the fits added after it, which works because IDs grow with append order. The queries
' filter the sorted list by inclusion, flag, acceptance, selection or pending state.
Imports System.IO

Imports Solrato.IO
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.Evaluation.KineticsAffinity
Imports Util = Solrato.S200.Evaluation.KineticsAffinity.Util
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.S200.SharedModules

''' <summary>
''' The main data class for the whole S200 Kinetic Summary
''' </summary>
Friend Class KineticData
	Implements IKineticData

	''' <summary>
	''' One manager per kept file; index i matches _fileProperties(i), and Sweep removes from both
	''' lists at the same index so they stay aligned.
	''' </summary>
	Private _evalMgrs As List(Of EvaluationManager)
	Private _fileProperties As List(Of String)
	Private _modelFits As List(Of ModelFit)
	Private _sortHandler As ModelFitComparer
	Private _notebook As String
	Private _environment As String
	Private _parentForm As MdiParentBaseForm
	''' <summary>
	''' Counts recorded by Mark: the files and fits present at that moment survive Sweep, and
	''' anything appended afterwards is discarded.
	''' </summary>
	Private _markedFiles, _markedFits As Integer	' used for marking and sweeping ...
	''' <summary>
	''' Read once in the constructor and handed to every EvaluationManager that AppendFileHelper
	''' creates.
	''' </summary>
	Private _fitStat As FitStatistics ' fit statistics that should be written to minidiag
	''' <summary>
	''' Union of marker names over all appended screening items, with no duplicates, in order of
	''' first appearance.
	''' </summary>
	Private _markerNames As List(Of String)
	Private _tableColumnList As ColumnDefinitionList
	Private _kaKdColumnList As ColumnDefinitionList
	Private _KDColumnList As ColumnDefinitionList

	Friend Sub New(parentForm As MdiParentBaseForm)
		_parentForm = parentForm
		_evalMgrs = New List(Of EvaluationManager)
		_fileProperties = New List(Of String)
		_markedFiles = 0
		_sortHandler = New ModelFitComparer
		_modelFits = New List(Of ModelFit)
		_markedFits = 0
		_markerNames = New List(Of String)

		' Runs after _modelFits and _markerNames are created because those lists are passed to
		' each ColumnDefinitionList.
		InitializeColumnLists()

		' retrieve the fit statistics that should be written to minidiag
		Try
			' With the GxP package installed, the common-settings GxPPreferences.ini is read;
			' otherwise the user's Preferences.ini.
			Dim GxPInstalled As Boolean = InstalledAddonPackages.GxpPackagedInstalled
			Dim iniFileName As String
			If GxPInstalled Then
				iniFileName = Path.Combine(EvaluationManager.GetSpecialFolder(EvaluationManager.SpecialFolder.CommonSettings), "GxPPreferences.ini")
			Else
				iniFileName = Path.Combine(EvaluationManager.GetSpecialFolder(EvaluationManager.SpecialFolder.UserSettings), "Preferences.ini")
			End If
			Dim iniFile As IniFile = New IniFile(iniFileName, True)
			Dim fitStatString As String = iniFile.GetString("Preferences", "FitStatistics", FitStatistics.noFitStatistics.ToString)
			' The stored text is matched against enum names. An unknown value, or any exception
			' while reading, falls back to noFitStatistics, so a missing or unreadable ini never
			' stops construction.
			Select Case fitStatString
				Case FitStatistics.noFitStatistics.ToString
					_fitStat = FitStatistics.noFitStatistics
				Case FitStatistics.ChiSqrFitStat.ToString
					_fitStat = FitStatistics.ChiSqrFitStat
				Case Else
					_fitStat = FitStatistics.noFitStatistics
			End Select
		Catch ex As Exception
			_fitStat = FitStatistics.noFitStatistics
		End Try
	End Sub

	Friend Function AppendFile(fileName As String) As Boolean
		' A handle of 0 means no storage handle, so this overload always opens by file name.
		Return AppendFileHelper(fileName, 0)
	End Function

	Friend Function AppendFile(storageHandle As Integer, fileName As String) As Boolean
		Return AppendFileHelper(fileName, storageHandle)
	End Function

	Private Function AppendFileHelper(fileName As String, fileStorageHandle As Integer) As Boolean
		Dim evalMgr As EvaluationManager = New EvaluationManager(_parentForm, Nothing, Nothing, 0, 0, False, _fitStat, True, "", False)
		evalMgr.ValidClassNames = New String() {"KineticsAffinity", "AffinityScreen", "KineticScreen"}
		evalMgr.OpenFilesAsReadOnly = True
		evalMgr.IsKineticSummary = True
		' A storage handle takes precedence over the file name; with neither, the method returns
		' False before anything is added.
		If fileStorageHandle <> 0 Then
			evalMgr.OpenEvaluationFileFromStorage(fileStorageHandle)
		ElseIf fileName IsNot Nothing Then
			evalMgr.OpenFile(_parentForm, fileName, False)
		Else
			Return False
		End If

		' When opening from storage, fileName may be Nothing or empty; the manager's OpenFileName
		' then serves as the label shown with each fit.
		Dim fileNameForFits As String = Path.GetFileNameWithoutExtension(fileName)
		If fileNameForFits = Nothing Then
			fileNameForFits = evalMgr.OpenFileName
		End If

		Dim fitList As List(Of ModelFit)
		Dim boAtLeastOneItemAdded As Boolean = False
		' IDs continue from the current count, so they stay unique and rise with append order;
		' with 5 fits already held, the first new entry gets ID 6.
		Dim fitID As Integer = 1 + _modelFits.Count
		For Each eBase As EvaluationItemBase In evalMgr.EvaluationItems
			' Only screening items yield fits here; KineticsAffinity items pass the class-name
			' check at open but add nothing.
			Select Case eBase.ClassName
				Case "AffinityScreen", "KineticScreen"
					Dim sBase As ScreeningItemBase = CType(eBase, ScreeningItemBase)
					' Items whose view creation is deferred are opened before their Fits are read.
					If eBase.DeferredViewCreation Then
						eBase.TriggerOpenItemSpecific()
					End If
					fitList = sBase.Fits

					If fitList.Count <> 0 Then
						boAtLeastOneItemAdded = True
						' Except adds only names not already present, keeping earlier names first.
						_markerNames.AddRange(sBase.MarkerNames.Except(_markerNames))
						' add all the kinetic classes and fits to this list
						For Each defFit As ModelFit In fitList.OrderBy(Function(m) m.ID)
							Dim resultAdapter As ScreeningResultsAdapter = New ScreeningResultsAdapter(sBase, defFit)
							Dim modelBases() As ModelBase
							' An accepted fit contributes only its accepted model. Any other fit
							' contributes one entry per model in AllModelBase; a cleared fit with
							' two models yields two entries and advances fitID by 2.
							If defFit.FitStatus = FitStatus.Accepted Then
								modelBases = New ModelBase() {defFit.ModelBase}
							Else
								modelBases = defFit.AllModelBase.ToArray()
							End If

							For Each modBase As ModelBase In modelBases
								_modelFits.Add(New ModelFit(fitID, defFit.Key, fileNameForFits, resultAdapter, modBase, defFit.HasModelResults(modBase), defFit.BlrName, defFit.FitStatus))
								fitID += 1
							Next
						Next
					End If
			End Select
		Next

		' The file is kept only if at least one screening item had fits; otherwise it is closed
		' and not counted in Files.
		If boAtLeastOneItemAdded Then
			_evalMgrs.Add(evalMgr)
			_fileProperties.Add(evalMgr.ExportResultFilePropertiesToXml().ToXml())
		Else
			evalMgr.CloseFile()
		End If

		' Re-sorts the whole list by the current arrangement, so positions returned by
		' ModelFitAtPos can change after every append.
		_modelFits.Sort(_sortHandler)
		Return boAtLeastOneItemAdded
	End Function

	Private Function ModelFitNotMarked(fit As ModelFit) As Boolean
		' Relies on IDs running 1..count; with Mark at 10 fits and three fits appended (IDs
		' 11-13), these three match wherever sorting placed them.
		Return fit.ID > _markedFits
	End Function

	Friend ReadOnly Property Files() As Integer
		Get
			Return _evalMgrs.Count
		End Get
	End Property

	Friend Property Notebook() As String
		Get
			Return _notebook
		End Get
		Set(value As String)
			_notebook = value
		End Set
	End Property

	Friend Property Environment() As String
		Get
			Return _environment
		End Get
		Set(value As String)
			_environment = value
		End Set
	End Property

	Friend Property ParentForm() As MdiParentBaseForm
		Get
			Return _parentForm
		End Get
		Set(value As MdiParentBaseForm)
			' Hands the new form to every open manager before storing it.
			For Each eval As EvaluationManager In _evalMgrs
				eval.MainForm = value
			Next
			_parentForm = value
		End Set
	End Property

	''' <summary>
	''' Closes every file, disposes every fit and resets the marks; marker names and column lists
	''' are left as they are.
	''' </summary>
	Friend Sub Clear()
		For Each evalmgr As EvaluationManager In _evalMgrs
			evalmgr.CloseFile()
		Next
		_evalMgrs.Clear()
		For Each modFit As ModelFit In _modelFits
			modFit.Dispose()
		Next
		_modelFits.Clear()
		_fileProperties.Clear()
		_markedFiles = 0
		_markedFits = 0

		_notebook = Nothing
		_environment = Nothing
	End Sub

	Friend Sub Mark()
		_markedFiles = _evalMgrs.Count
		_markedFits = _modelFits.Count
	End Sub

	Friend Sub Sweep()
		For Each fit As ModelFit In _modelFits
			If ModelFitNotMarked(fit) Then
				fit.Dispose()
			End If
		Next
		' Fits are disposed first, then removed with the same predicate, so each discarded fit is
		' disposed exactly once.
		_modelFits.RemoveAll(AddressOf ModelFitNotMarked)

		' Removes repeatedly at index _markedFiles; later entries shift down into that slot until
		' only the marked files remain.
		If _evalMgrs.Count > _markedFiles Then
			Do
				_evalMgrs(_markedFiles).CloseFile()
				_evalMgrs.RemoveAt(_markedFiles)
				_fileProperties.RemoveAt(_markedFiles)
			Loop While _evalMgrs.Count > _markedFiles
		End If
	End Sub

	Friend Sub SetFileProperties(index As Integer, propertyInfo As String)
		' Indexes at or above the count are silently ignored.
		If index < _fileProperties.Count Then
			_fileProperties(index) = propertyInfo
		End If
	End Sub

	Friend Sub InitializeColumnLists()
		_tableColumnList = New ColumnDefinitionList(PredefinedColumnsType.KineticsSummaryTable, _modelFits, _markerNames)
		_kaKdColumnList = New ColumnDefinitionList(PredefinedColumnsType.KineticsSummaryKaKd, _modelFits, _markerNames)
		_KDColumnList = New ColumnDefinitionList(PredefinedColumnsType.Affinity, _modelFits, _markerNames)
	End Sub

	Public ReadOnly Property ModelFitCount() As Integer Implements IKineticData.ModelFitCount
		Get
			Return _modelFits.Count
		End Get
	End Property

	Public ReadOnly Property ModelFits() As ModelFit() Implements IKineticData.ModelFits
		Get
			' Copies the list in its current sort order; with no fits, Dim fits(-1) gives an empty
			' array.
			Dim fits(ModelFitCount - 1) As ModelFit
			For i As Integer = 0 To ModelFitCount - 1
				fits(i) = ModelFitAtPos(i)
			Next
			Return fits
		End Get
	End Property

	Public Property Annotations() As List(Of Annotation) Implements IKineticData.Annotations
		Get
			Throw New NotSupportedException()
		End Get
		Set(value As List(Of Annotation))
			Throw New NotSupportedException()
		End Set
	End Property

	Friend Property TableColumnList() As ColumnDefinitionList
		Get
			Return _tableColumnList
		End Get
		Set(value As ColumnDefinitionList)
			_tableColumnList = value
		End Set
	End Property

	Friend Property KaKdColumnList() As ColumnDefinitionList
		Get
			Return _kaKdColumnList
		End Get
		Set(value As ColumnDefinitionList)
			_kaKdColumnList = value
		End Set
	End Property

	Friend Property KDColumnList() As ColumnDefinitionList
		Get
			Return _KDColumnList
		End Get
		Set(value As ColumnDefinitionList)
			_KDColumnList = value
		End Set
	End Property

	Public Function ModelFitAtPos(index As Integer) As ModelFit Implements IKineticData.ModelFitAtPos
		Return _modelFits(index)
	End Function

	Friend Function FileProperties(index As Integer) As String
		Return _fileProperties(index)
	End Function

	Friend Function FileData(index As Integer) As EvaluationManager
		Return _evalMgrs(index)
	End Function

	''' <summary>
	''' Linear search by ID, independent of sort order; returns Nothing when no fit has that ID.
	''' </summary>
	Friend Function ModelFitFromId(id As Integer) As ModelFit Implements IKineticData.ModelFitFromId
		For Each fit As ModelFit In _modelFits
			If fit.ID = id Then
				Return fit
			End If
		Next
		Return Nothing
	End Function

	''' <summary>
	''' not relevant within summary
	''' </summary>
	Public Property Current() As ModelFit Implements IKineticData.Current

	''' <summary>
	''' not relevant within summary
	''' </summary>
	Public Property Selection() As IEnumerable(Of ModelFit) Implements IKineticData.Selection

	Public ReadOnly Property MarkerNames() As String() Implements IKineticData.MarkerNames
		Get
			' Returns a new array, so callers cannot change the stored names.
			Return _markerNames.ToArray()
		End Get
	End Property

	Public ReadOnly Property CutSettings As MasterCutSettings Implements IKineticData.CutSettings
		Get
			Return Nothing
		End Get
	End Property

	Public ReadOnly Property Filter As ModelFitFilter Implements IKineticData.Filter
		Get
			Return Nothing
		End Get
	End Property

	Public Sub Arrange(type As ColumnDefinition) Implements IKineticData.Arrange
		' Changes the shared comparer's arrangement, then re-sorts; AppendFileHelper uses the same
		' comparer, so later appends keep this order.
		_sortHandler.ArrangeBy(type)
		_modelFits.Sort(_sortHandler)
	End Sub

	Public Sub GetCurrentArrange(ByRef primaryType As ColumnDefinition, ByRef primaryIsAscending As Boolean, ByRef secondaryType As ColumnDefinition, ByRef secondaryIsAscending As Boolean) Implements IKineticData.GetCurrentArrange
		_sortHandler.GetCurrentArrange(primaryType, primaryIsAscending, secondaryType, secondaryIsAscending)
	End Sub

	Public Function HasExcludedOrUncheckedFits() As Boolean Implements IKineticData.HasExcludedOrUncheckedFits
		Return _modelFits.Any(Function(m) Not m.IsCheckedInKineticsSummary)
	End Function

	Public Sub IncludeAllFits() Implements IKineticData.IncludeAllFits
		For Each fit As ModelFit In _modelFits
			' Only Rejected fits become Cleared; Accepted and other statuses are left untouched.
			If fit.FitStatus = FitStatus.Rejected Then
				fit.ChangeFitStatus(FitStatus.Cleared)
			End If
		Next
	End Sub

	Public Function ChangeSelectionsStatus(changeType As FitStatus) As IEnumerable(Of ModelFit) Implements IKineticData.ChangeSelectionsStatus
		Dim changedModelFits As IList(Of ModelFit) = New List(Of ModelFit)
		If Selection IsNot Nothing Then
			For Each fit As ModelFit In Selection
				' A fit without results is never set to Accepted; it is skipped and left out of
				' the returned list. Other target statuses are applied to every selected fit.
				If fit.HasResults OrElse changeType <> FitStatus.Accepted Then
					fit.ChangeFitStatus(changeType)
					changedModelFits.Add(fit)
				End If
			Next
		End If
		Return changedModelFits
	End Function

	''' <summary>
	''' Returns all <see cref="ModelFit"/> that verify the provided conditions.
	''' </summary>
	''' <param name="isIncluded">True to look for included fits; False else.</param>
	''' <param name="isFlagged">True to look for flagged fits; False else.</param>
	''' <param name="isAccepted">True to look for accepted fits; False else.</param>
	''' <param name="isSelected">True to apply the query to selected fits; False to apply it to all fits.</param>
	Public Function FitsQuery(Optional isIncluded As Boolean? = Nothing, Optional isFlagged As Boolean? = Nothing, Optional isAccepted As Boolean? = Nothing, Optional isSelected As Boolean? = Nothing) As IEnumerable(Of ModelFit) Implements IKineticData.FitsQuery
		' Starts from a snapshot array in sort order; the Where filters are lazy and are evaluated
		' only when the result is enumerated.
		Dim fitsCollection As IEnumerable(Of ModelFit) = ModelFits
		If isSelected.HasValue AndAlso isSelected.Value Then
			' A Nothing Selection yields an empty result, not all fits.
			fitsCollection = If(Selection, Enumerable.Empty(Of ModelFit)())
		End If

		If isIncluded IsNot Nothing Then
			' A Nothing argument leaves that property unrestricted; each supplied one narrows the
			' set further.
			fitsCollection = fitsCollection.Where(Function(p) p.Included = isIncluded.Value)
		End If

		If isFlagged IsNot Nothing Then
			fitsCollection = fitsCollection.Where(Function(p) p.IsFlagged = isFlagged.Value)
		End If

		If isAccepted IsNot Nothing Then
			fitsCollection = fitsCollection.Where(Function(p) p.IsAccepted = isAccepted.Value)
		End If

		Return fitsCollection
	End Function

	''' <summary>
	''' Returns ModelFits restricted to a specified subset of fits
	''' </summary>
	Public Function FitsQuery(ByVal applyTo As ApplyTo, Optional fitPending As Boolean? = Nothing) As IEnumerable(Of ModelFit) Implements IKineticData.FitsQuery
		' Determines the set of fits to apply the function to
		Dim modelFitCollection As IEnumerable(Of ModelFit) = Nothing
		' The Accepted flag gathers included fits that are flagged and not accepted, exactly as
		' this query states.
		If Util.HasFlag(applyTo, ApplyTo.Accepted) Then
			modelFitCollection = FitsQuery(isIncluded:=True, isFlagged:=True, isAccepted:=False)
		End If
		' Cleared adds included unflagged fits that are not accepted.
		If Util.HasFlag(applyTo, ApplyTo.Cleared) Then
			Dim addFitCollection As IEnumerable(Of ModelFit) = FitsQuery(isIncluded:=True, isFlagged:=False, isAccepted:=False)
			If modelFitCollection Is Nothing Then
				modelFitCollection = addFitCollection
			Else
				modelFitCollection = modelFitCollection.Union(addFitCollection)
			End If
		End If
		If Util.HasFlag(applyTo, ApplyTo.Selected) Then
			' Selected adds included, not-accepted fits from Selection, whatever their flag.
			Dim addFitCollection As IEnumerable(Of ModelFit) = FitsQuery(isIncluded:=True, isAccepted:=False, isSelected:=True)
			If modelFitCollection Is Nothing Then
				modelFitCollection = addFitCollection
			Else
				modelFitCollection = modelFitCollection.Union(addFitCollection)
			End If
		End If

		If modelFitCollection Is Nothing Then
			modelFitCollection = Enumerable.Empty(Of ModelFit)()
		End If
		' Distinct drops fits matched by more than one flag, such as a selected fit that is also
		' in the Cleared set.
		modelFitCollection = modelFitCollection.Distinct

		' True keeps only pending fits, False only non-pending ones; Nothing keeps both.
		If fitPending IsNot Nothing Then
			If fitPending.Value Then
				modelFitCollection = modelFitCollection.Where(Function(p) p.FitPending)
			Else
				modelFitCollection = modelFitCollection.Where(Function(p) Not p.FitPending)
			End If
		End If

		Return modelFitCollection
	End Function

	Public Function FitsQuery(tableMode As TableMode) As IEnumerable(Of ModelFit) Implements IKineticData.FitsQuery
		' Passes the live list rather than the ModelFits copy to the shared helper.
		Return Util.FitsQuery(_modelFits, tableMode)
	End Function

	Public Function MoveToVisible() As Boolean Implements IKineticData.MoveToVisible
		Return Nothing
	End Function
End Class
