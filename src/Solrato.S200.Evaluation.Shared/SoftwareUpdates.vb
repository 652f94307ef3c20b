' Reads an edition string and two lists of update entries once, in the shared constructor, from
' two INI-style log files in the application's startup folder, and exposes them through read-only
' shared properties. Each list is built by LoadUpdates, which merges one section from both files.
' The merged lines are sorted case-insensitively, and duplicate ids get a "#n" suffix so each id
' stays unique. Only the descriptions are handed out. If loading throws, the error is shown in a
' message box, and anything not yet loaded keeps its default: an empty edition or a Nothing array.
Imports Solrato.IO

Public Class SoftwareUpdates

#Region "Constants"
	Private Const _VERSION_LOG_FILE As String = "\SYSTEM\Version.log"
	Private Const _UPDATES_LOG_FILE As String = "\SYSTEM\Updates.log"

	Private Const _VERSION_SECTION As String = "Version"
	Private Const _EDITION_KEY As String = "Edition"

	Private Const _UPDATES_SECTION As String = "Updates"
	Private Const _KIN_SUMMARY_UPDATES_SECTION As String = "UpdatesKinSummary"
#End Region ' Constants

#Region "Variables"
	''' <summary>
	''' Set only by the shared constructor; the arrays stay Nothing when their section yields no
	''' entries.
	''' </summary>
	Private Shared _edition As String
	Private Shared _updates As UpdateItem()
	Private Shared _kinSummaryUpdates As UpdateItem()
#End Region ' Variables

#Region "Properties"
	Public Shared ReadOnly Property Edition() As String
		Get
			Return _edition
		End Get
	End Property

	Public Shared ReadOnly Property Updates() As String()
		Get
			Return UpdateItemArrayToStringArray(_updates)
		End Get
	End Property

	Public Shared ReadOnly Property Count() As Integer
		Get
			If _updates Is Nothing Then Return 0 Else Return _updates.Length
		End Get
	End Property

	Public Shared ReadOnly Property IsAvailable() As Boolean
		Get
			Return _updates IsNot Nothing AndAlso _updates.Length > 0
		End Get
	End Property

	Public Shared ReadOnly Property KinSummaryUpdates() As String()
		Get
			Return UpdateItemArrayToStringArray(_kinSummaryUpdates)
		End Get
	End Property

	Public Shared ReadOnly Property KinSummaryCount() As Integer
		Get
			If _kinSummaryUpdates Is Nothing Then Return 0 Else Return _kinSummaryUpdates.Length
		End Get
	End Property

	Public Shared ReadOnly Property KinSummaryIsAvailable() As Boolean
		Get
			Return _kinSummaryUpdates IsNot Nothing AndAlso _kinSummaryUpdates.Length > 0
		End Get
	End Property
#End Region ' Properties

#Region "Shared Constructors"
	Shared Sub New()
		' Assigned before the Try so a load failure still leaves a defined edition for
		' MergeVersionNumberAndEdition.
		_edition = "" ' standard edition
		Try
			' load edition from version file
			Dim versionIniFile As New IniFile(Application.StartupPath & _VERSION_LOG_FILE, False)

			' load edition from updates.log file
			Dim updatesIniFile As New IniFile(Application.StartupPath & _UPDATES_LOG_FILE, False)
			_edition = updatesIniFile.GetString(_VERSION_SECTION, _EDITION_KEY, "")
			' Version.log wins; the Updates.log value is only passed as the default when
			' Version.log has no Edition key.
			_edition = versionIniFile.GetString(_VERSION_SECTION, _EDITION_KEY, _edition)

			LoadUpdates(_updates, _UPDATES_SECTION)
			LoadUpdates(_kinSummaryUpdates, _KIN_SUMMARY_UPDATES_SECTION)
		Catch ex As Exception
			MsgBox(ex.ToString)
		End Try
	End Sub
#End Region ' Shared Constructors

#Region "Public methods"
	''' <summary>
	''' Return the <paramref name="baseNumber"/> extended when needed by the appropriate edition text.
	''' </summary>
	Public Shared Function MergeVersionNumberAndEdition(ByVal baseNumber As String) As String
		' With an edition set, baseNumber must be non-empty because its last character is read.
		' With edition " PR", "5.2" becomes "5.2 PR" and "5.2a" becomes "5.2a: PR".
		If _edition = "" Then
			Return baseNumber
		Else
			' only add text like " PR" if the baseNumber ends with a digit or a space else add a :
			Dim lastChar As String = baseNumber.Substring(baseNumber.Length - 1)
			If (Asc(lastChar) >= Asc("0") AndAlso Asc(lastChar) <= Asc("9")) OrElse lastChar = " " Then
				' add as is
				Return baseNumber + _edition
			Else
				Return baseNumber + ":" + _edition
			End If
		End If
	End Function
#End Region ' Public methods

#Region "Private methods"
	Private Class UpdateItem
		Private _id As String
		Private _description As String

		Public ReadOnly Property Id() As String
			Get
				Return _id
			End Get
		End Property

		Public ReadOnly Property Description() As String
			Get
				Return _description
			End Get
		End Property

		''' <summary>
		''' Splits at the first "=" only, so "A=x=y" gives id "A" and description "x=y"; the text
		''' must contain "=".
		''' </summary>
		Public Sub New(ByVal updateDefinition As String)
			Dim items As String() = updateDefinition.Split("=".ToCharArray(), 2)
			_id = items(0)
			_description = items(1)
		End Sub

		Public Sub New(ByVal updateId As String, ByVal updateDescription As String)
			_id = updateId
			_description = updateDescription
		End Sub

	End Class

	''' <summary>
	''' Leaves updateItems untouched when neither file contributes a valid line.
	''' </summary>
	Private Shared Sub LoadUpdates(ByRef updateItems As UpdateItem(), ByVal section As String)
		Dim versionIniFile As New IniFile(Application.StartupPath + _VERSION_LOG_FILE, False)
		Dim updatesIniFile As New IniFile(Application.StartupPath + _UPDATES_LOG_FILE, False)
		Dim allUpdates As New ArrayList
		LoadUpdates(allUpdates, versionIniFile, section)
		LoadUpdates(allUpdates, updatesIniFile, section)
		' Sorting whole "id=description" lines orders entries by id first, ignoring case.
		allUpdates.Sort(CaseInsensitiveComparer.DefaultInvariant)
		Dim items As New ArrayList
		Dim updatedIds As New Hashtable(StringComparer.InvariantCultureIgnoreCase)
		For Each line As String In allUpdates
			Dim updateLine As String() = line.Split("=".ToCharArray(), 2)
			Dim index As Integer = 0
			Dim updateId As String = updateLine(0)
			' The Hashtable ignores case, so lines "K1=a" and "k1=b" get ids "K1" and "k1#1", and
			' a third "K1" line would become "K1#2".
			While updatedIds.ContainsKey(updateId)
				index += 1
				updateId = updateLine(0) + "#" + index.ToString()
			End While
			updatedIds.Add(updateId, Nothing)
			items.Add(New UpdateItem(updateId, updateLine(1)))
		Next
		If items.Count > 0 Then
			updateItems = New UpdateItem(items.Count - 1) {}
			items.CopyTo(updateItems)
		End If
	End Sub

	''' <summary>
	''' Lines are split on line feeds and trimmed, which also drops a trailing carriage return. Only
	''' lines with an "=" and a non-blank description are kept, so "X= " is skipped.
	''' </summary>
	Private Shared Sub LoadUpdates(ByVal array As ArrayList, ByVal iniFile As IniFile, ByVal section As String)
		Dim updatesSection As String = iniFile.GetSection(section)
		If updatesSection IsNot Nothing Then
			Dim updateLines As String() = updatesSection.Split(Chr(10))
			For Each oneLine As String In updateLines
				Dim items As String() = oneLine.Split("=".ToCharArray(), 2)
				If items.Length = 2 AndAlso items(1).Trim.Length > 0 Then
					array.Add(oneLine.Trim)
				End If
			Next
		End If
	End Sub

	''' <summary>
	''' Returns Nothing rather than an empty array when there are no entries; callers can check
	''' IsAvailable or the counts first.
	''' </summary>
	Private Shared Function UpdateItemArrayToStringArray(ByVal updateItems As UpdateItem()) As String()
		If updateItems Is Nothing OrElse updateItems.Length = 0 Then
			Return Nothing
		Else
			Dim updates(updateItems.Length - 1) As String
			For index As Integer = 0 To updateItems.Length - 1
				updates(index) = updateItems(index).Description
			Next
			Return updates
		End If
	End Function
#End Region ' Private methods
End Class
