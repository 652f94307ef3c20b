' Holds the ordered list of export columns for a kinetics or affinity evaluation, and builds it
' from one of three sources: a per-type XML template file, a section stored in a method, or a
' fresh set of summary and parameter columns taken from the current model fit. Stored columns are
' keyed by model name, number of curve subsets and fit statistics setting.
' GetFitSpecificTemplateSection finds the matching Model node, and the XmlSection constructors
' rebuild the columns in their saved index order. Save, SaveTemplateColumns and SavetoMethod write
' the columns back with a 0-based index. Every Add, Insert and Set passes through CheckUniqueness,
' so NameAndUnit stays unique in the list. The remaining members let a UI select, move, show, hide
' and compare columns.
Imports System.Collections.ObjectModel
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Xml
Imports Solrato.ExceptionManagement
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.XmlManagement

Public Class ExportDataColumnDefinitionList
	Inherits Collection(Of ExportDataColumnDefinition)
	Implements ICloneable


#Region " Consts "
	''' <summary>
	''' XML names used on both read and write: a MainSection holds Model nodes carrying ModelName,
	''' NoSubsets and fit statistics attributes, and each Model node has a columns child whose
	''' column children carry an index attribute.
	''' </summary>
	Private Const _MAIN_SECTION As String = "MainSection"
	Private Const _COLUMNS_SECTION As String = "columns"
	Private Const _MODEL As String = "Model"
	Private Const _MODELNAME As String = "ModelName"
	Private Const _NO_SUBSETS As String = "NoSubsets"
	Private Const _FITSTATISTICS As String = "FitStatics"

	Private Const _COLUMN_SECTION As String = "column"
	Private Const _INDEX_ATTRIBUTE As String = "index"
	''' <summary>
	''' The {0} placeholder takes the PredefinedColumnsType name, so Kinetics gives
	''' ExportColumnsKinetics.xml inside the template folder.
	''' </summary>
	Private Const _TEMPLATE_FILE_FORMAT As String = "ExportColumns{0}.xml"

#End Region

#Region " Fields "
	''' <summary>
	''' These read-only fields are set only in constructors and are passed on unchanged to clones
	''' and to visible-column subsets.
	''' </summary>
	Private ReadOnly _predefinedType As PredefinedColumnsType
	Private ReadOnly _currentModelbase As ModelBase
	''' <summary>
	''' Holds the fit statistics value the columns were stored or built for. In the mode-based XML
	''' constructor it keeps the enum default when no matching Model node exists or the node has no
	''' children.
	''' </summary>
	Private ReadOnly _fitModelStatics As FitStatistics
#End Region

#Region " Constructor "


	Public ReadOnly Property FitStatistics() As FitStatistics
		Get
			Return _fitModelStatics
		End Get
	End Property

	''' <summary>
	''' Loads the template columns for the mode (falling back to factory columns when no template
	''' matches) and copies them in through Add, so the uniqueness check applies to each column.
	''' </summary>
	Public Sub New(ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal currentModelbase As ModelBase)
		_predefinedType = ConvertModeToType(mode)
		_currentModelbase = currentModelbase
		Dim list As ExportDataColumnDefinitionList = CreateTemplateColumns(_predefinedType, currentModelbase, Nothing)
		For Each c As ExportDataColumnDefinition In list
			Me.Add(c)
		Next c
		_fitModelStatics = list.FitStatistics
	End Sub

	''' <summary>
	''' Collection(Of T) wraps the given list rather than copying it and bypasses InsertItem, so
	''' these items are not checked for uniqueness. Callers pass freshly built lists.
	''' </summary>
	Private Sub New(ByVal list As IList(Of ExportDataColumnDefinition), _
			ByVal predefinedType As PredefinedColumnsType, ByVal fitStatics As FitStatistics, ByVal modelFit As ModelBase)
		MyBase.New(list)
		_predefinedType = predefinedType
		_currentModelbase = modelFit
		_fitModelStatics = fitStatics
	End Sub

	''' <summary>
	''' Constructor
	''' </summary>
	''' <param name="section">MainSection</param>
	''' <param name="mode">KineticsAffinityMode</param>
	''' <param name="modelFit">ModelBase</param>
	Public Sub New(ByVal section As XmlSection, ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal modelFit As ModelBase)
		' Three outcomes: no matching Model node gives factory columns; a matching node with
		' children gives its stored columns in index order; a matching node without children
		' leaves the list empty.
		_predefinedType = ConvertModeToType(mode)
		If section Is Nothing Then
			Throw New ArgumentNullException("section")
		End If
		_currentModelbase = modelFit
		Dim fitModelSection As XmlSection = GetFitSpecificTemplateSection(section, modelFit)
		If fitModelSection Is Nothing Then
			Dim list As ExportDataColumnDefinitionList = CreateFactoryColumns(mode, modelFit)
			For Each c As ExportDataColumnDefinition In list
				Me.Add(c)
			Next c
		ElseIf fitModelSection.HasChildNodes Then
			' Columns are ordered by their index attribute, not by document order. For example,
			' indexes "2","0","1" load as 0,1,2. A non-numeric index makes Integer.Parse throw.
			Dim sortedItems = From n In fitModelSection.GetSection(_COLUMNS_SECTION).GetChildNodes().OfType(Of XmlNode)() _
					Select s = Util.CreateSection(n) _
					Order By Integer.Parse(s.GetAttribute(_INDEX_ATTRIBUTE).Value, NumberStyles.Integer, NumberFormatInfo.InvariantInfo)
			' The predefined set is built once and handed to every column constructor.
			Dim pred As ExportDataColumnDefinitionList = CreatePredefinedColumns(PredefinedType, modelFit)
			For Each s As XmlSection In sortedItems
				Me.Add(New ExportDataColumnDefinition(s, pred))
			Next s
			' The attribute holds the integer written by Save, which is converted back to the enum
			' here.
			_fitModelStatics = CType(fitModelSection.GetAttribute(_FITSTATISTICS).Value, FitStatistics)
		End If
	End Sub

	''' <summary>
	''' Expects the Model section itself, as returned by GetFitSpecificTemplateSection, so no key
	''' matching happens here.
	''' </summary>
	Public Sub New(ByVal section As XmlSection, ByVal predefinedType As PredefinedColumnsType, ByVal modelFit As ModelBase)
		If section Is Nothing Then
			Throw New ArgumentNullException("section")
		End If

		_predefinedType = predefinedType
		_currentModelbase = modelFit
		Dim sortedItems = From n In section.GetSection(_COLUMNS_SECTION).GetChildNodes().OfType(Of XmlNode)() _
				Select s = Util.CreateSection(n) _
				Order By Integer.Parse(s.GetAttribute(_INDEX_ATTRIBUTE).Value, NumberStyles.Integer, NumberFormatInfo.InvariantInfo)
		Dim pred As ExportDataColumnDefinitionList = CreatePredefinedColumns(predefinedType, modelFit)
		For Each s As XmlSection In sortedItems
			Me.Add(New ExportDataColumnDefinition(s, pred))
		Next s
		_fitModelStatics = CType(section.GetAttribute(_FITSTATISTICS).Value, FitStatistics)
	End Sub

#End Region

#Region " Properties "

	Public ReadOnly Property HasVisibleCheckBox() As Boolean
		Get
			' Used to decide whether GetVisibleCheckBoxIndex can be called without throwing.
			Return Me.Any(Function(c) c.Visible AndAlso c.CellType = ColumnCellType.CheckBox)
		End Get
	End Property

	Friend ReadOnly Property PredefinedType() As PredefinedColumnsType
		Get
			Return _predefinedType
		End Get
	End Property


#End Region

#Region " Reset & Template handling "

	''' <summary>
	''' Builds the predefined summary columns, then lets UpdateColumns put the model's parameter
	''' columns in front of them.
	''' </summary>
	Public Shared Function CreateFactoryColumns(ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal currentModelbase As ModelBase) As ExportDataColumnDefinitionList
		'create a new list containing a fresh set of predefined columns
		'these columns do not contain any column of type annotation
		Dim list As ExportDataColumnDefinitionList = CreatePredefinedColumns(ConvertModeToType(mode), currentModelbase)
		'update the predefined columns with a valid set of parameters
		list.UpdateColumns(currentModelbase)

		'now the list contains a valid set of predefined columns followed by a set of parameter columns
		'this list however contains no column references to annotations
		Return list
	End Function

	''' <summary>
	''' Same as calling the public mode constructor: template columns if a matching template exists,
	''' otherwise factory columns.
	''' </summary>
	Public Shared Function CreateUpdatedColumns(ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal currentModelbase As ModelBase) As ExportDataColumnDefinitionList
		Return New ExportDataColumnDefinitionList(mode, currentModelbase)
	End Function

	Public Shared Function CreateFactoryColumns(ByVal predefinedType As PredefinedColumnsType, ByVal currentModelbase As ModelBase) As ExportDataColumnDefinitionList
		'create a new list containing a fresh set of predefined columns
		'these columns do not contain any column of type annotation
		Dim list As ExportDataColumnDefinitionList = CreatePredefinedColumns(predefinedType, currentModelbase)
		'update the predefined columns with a valid set of parameters
		list.UpdateColumns(currentModelbase)

		'now the list contains a valid set of predefined columns followed by a set of parameter columns
		'this list however contains no column references to annotations
		Return list
	End Function


	Public Shared Function CreateTemplateColumns(ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal currentModelbase As ModelBase) As ExportDataColumnDefinitionList
		'Open the template defined in the exportColumnsx.xml
		Dim list As ExportDataColumnDefinitionList = OpenTemplateColumns(ConvertModeToType(mode), currentModelbase)

		If list Is Nothing Then
			'create a new list containing a fresh set of predefined columns
			'these columns do not contain any column of type annotation
			list = CreateFactoryColumns(ConvertModeToType(mode), currentModelbase)
			'now the list contains a valid set of predefined columns followed by a set of parameter columns
			'this list however contains no column references to annotations
		End If
		Return list
	End Function

	''' <summary>
	''' The annotationNames argument does not affect the result; the list comes from the template
	''' file or, when that yields Nothing, from the factory columns.
	''' </summary>
	Public Shared Function CreateTemplateColumns(ByVal predefinedType As PredefinedColumnsType, ByVal currentModelbase As ModelBase, ByVal annotationNames As IEnumerable(Of String)) As ExportDataColumnDefinitionList

		'open the template defined in the exportColumnsx.xml
		Dim list As ExportDataColumnDefinitionList = OpenTemplateColumns(predefinedType, currentModelbase)

		If list Is Nothing Then
			'create a new list containing a fresh set of predefined columns
			'these columns do not contain any column of type annotation
			list = CreateFactoryColumns(predefinedType, currentModelbase)
			'now the list contains a valid set of predefined columns followed by a set of parameter columns
			'this list however contains no column references to annotations
		End If

		Return list

	End Function

#End Region

#Region " Import / Export "
	''' <summary>
	''' Writes this list under the section as one Model node keyed by the current model name, subset
	''' count and EvaluationManager.FitStatistics.
	''' </summary>
	Public Sub Save(ByVal section As XmlSection)
		Try
			If section Is Nothing Then
				Throw New ArgumentNullException("section")
			End If
			Dim modelSection As XmlSection
			Dim modelNode As XmlNode = Nothing
			Dim doc As XmlDocument = section.Document
			' A fit with no curve set counts as one subset. GetFitSpecificTemplateSection uses the
			' same rule, so saved keys and looked-up keys agree.
			Dim subSets As Integer = If(_currentModelbase.CurveSet IsNot Nothing, _currentModelbase.CurveSet.NoSubsets, 1)
			If section.HasChildNodes Then
				Dim c As XmlNodeList = section.GetChildNodes()
				For Each x As XmlNode In c
					' A node matches only when all three keys are equal. For example, a saved
					' ModelName with NoSubsets 3 is not reused for the same model fitted with 2
					' subsets.
					If x.Attributes(_MODELNAME).Value = _currentModelbase.ModelName _
							AndAlso CInt(x.Attributes(_NO_SUBSETS).Value) = subSets _
							AndAlso CInt(x.Attributes(_FITSTATISTICS).Value) = CInt(EvaluationManager.FitStatistics) Then
						modelNode = x
						Exit For
					End If
				Next x
			End If

			' Reuses the matching Model node if one was found, otherwise creates a new Model
			' element in the same document. Either way, its attributes and columns are then
			' written again.
			If modelNode Is Nothing Then
				modelSection = Util.CreateSection(_MODEL, doc)
			Else
				modelSection = Util.CreateSection(modelNode)
			End If

			modelSection.RemoveAll("")

			modelSection.AddAttribute(_MODELNAME, _currentModelbase.ModelName)
			modelSection.AddAttribute(_NO_SUBSETS, subSets)
			modelSection.AddAttribute(_FITSTATISTICS, CInt(EvaluationManager.FitStatistics))

			Dim columnsSection As XmlSection = Util.CreateSection(_COLUMNS_SECTION, doc)

			' The index is the column's position in this list, starting at 0. The XmlSection
			' constructors sort by it, so the column order survives a save and reload.
			Dim index As Integer = 0
			For Each column As ExportDataColumnDefinition In Me
				Dim innerSection As XmlSection = Util.CreateSection(_COLUMN_SECTION, doc)
				column.Save(innerSection)
				innerSection.AddAttribute(_INDEX_ATTRIBUTE, index)
				columnsSection.AddChildSection(innerSection)
				index += 1
			Next column

			modelSection.AddChildSection(columnsSection)
			section.AddChildSection(modelSection)
		Catch ex As Exception
			' Errors are shown in a dialog and not rethrown, so callers cannot tell whether the
			' save succeeded.
			ExceptionManager.Instance.ShowDialog(Nothing, ex)
		End Try
	End Sub

	''' <summary>
	''' Reads the whole template file if it exists, merges this list in through Save, and then
	''' overwrites the file as UTF-8. A missing file starts from an empty MainSection.
	''' </summary>
	Public Sub SaveTemplateColumns()
		Try
			Dim filename As String = CreateTemplateFileName(_predefinedType)
			Dim mainSection As XmlSection
			If Not File.Exists(filename) Then
				mainSection = Util.CreateSection(_MAIN_SECTION, New XmlDocument)
			Else
				Using reader = New StreamReader(filename, Encoding.UTF8)
					mainSection = New XmlSection(reader.ReadToEnd())
				End Using
			End If
			Save(mainSection)
			Using writer = New StreamWriter(filename, False, Encoding.UTF8)
				writer.Write(mainSection.ToXml())
			End Using
		Catch ex As Exception
			ExceptionManager.Instance.ShowDialog(Nothing, ex)
			' swallow exception
		End Try
	End Sub

	''' <summary>
	''' Unlike Save, this never looks for an existing Model node; it always appends a new
	''' MainSection holding one Model node to the method section.
	''' </summary>
	Public Sub SavetoMethod(ByVal section As XmlSection)

		Try
			'Save To Method
			Dim mainSection As XmlSection = Util.CreateSection(_MAIN_SECTION, New XmlDocument)
			Dim modelSection As XmlSection = Util.CreateSection(_MODEL, section.Document)

			' If writing the model or columns fails, the error is reported here and the
			' MainSection is still appended, possibly without a Model child.
			Try
				modelSection.AddAttribute(_MODELNAME, _currentModelbase.ModelName)
				modelSection.AddAttribute(_NO_SUBSETS, If(_currentModelbase.CurveSet IsNot Nothing, _currentModelbase.CurveSet.NoSubsets, 1))
				modelSection.AddAttribute(_FITSTATISTICS, CInt(EvaluationManager.FitStatistics))

				Dim columnsSection As XmlSection = Util.CreateSection(_COLUMNS_SECTION, section.Document)
				Dim index As Integer = 0
				For Each column As ExportDataColumnDefinition In Me
					Dim innerSection As XmlSection = Util.CreateSection(_COLUMN_SECTION, section.Document)
					column.Save(innerSection)
					innerSection.AddAttribute(_INDEX_ATTRIBUTE, index)
					columnsSection.AddChildSection(innerSection)
					index += 1
				Next column


				modelSection.AddChildSection(columnsSection)
				mainSection.AddChildSection(modelSection)
			Catch ex As Exception
				ExceptionManager.Instance.ShowDialog(Nothing, ex)
			End Try

			section.AddChildSection(mainSection)

		Catch ex As Exception
			ExceptionManager.Instance.ShowDialog(Nothing, ex)
		End Try
	End Sub

	''' <summary>
	''' Returns Nothing when the method's MainSection has no node matching the current fit, so the
	''' caller can choose a fallback. The constructor then repeats the same lookup.
	''' </summary>
	Public Shared Function OpenFromMethod(ByVal section As XmlSection, ByVal mode As EnumsAndHelp.KineticsAffinityMode, ByVal currentModelbase As ModelBase) As ExportDataColumnDefinitionList
		Dim mainSection As XmlSection = section.GetSection(_MAIN_SECTION)
		If GetFitSpecificTemplateSection(mainSection, currentModelbase) IsNot Nothing Then
			Return New ExportDataColumnDefinitionList(mainSection, mode, currentModelbase)
		Else
			Return Nothing
		End If
	End Function

#Region "Generate Text"

	Public Sub ToPreview(ByRef txtGen As EvalItemPreviewGenerator)
		' Only visible columns appear in the preview, and nothing at all is added when none are
		' visible.
		Dim visibleItems As ExportDataColumnDefinition() = (From c As ExportDataColumnDefinition In Me Where c.Visible).ToArray()

		If visibleItems.Count = 0 Then Return

		txtGen.AddEmptyRow()
		txtGen.AddRow("Export columns")
		For Each item As ExportDataColumnDefinition In visibleItems
			txtGen.AddIndentedRow(item.NameAndUnit)
		Next item
	End Sub

#End Region

#End Region

#Region " List operations "


	Public Sub DeselectAll()
		For Each c As ExportDataColumnDefinition In Me
			c.Selected = False
		Next c
	End Sub
	''' <summary>
	''' Scanning upward moves each selected item one slot toward the front. For example, with
	''' [A,B,C,D] and B and C selected, the result is [B,C,A,D]. Remove must come before Insert,
	''' because InsertItem would otherwise reject the item as a duplicate.
	''' </summary>
	Public Sub MoveSelectedUp()
		If Count = 0 OrElse Item(0).Selected Then
			Throw New InvalidOperationException("Cannot move up.")
		End If

		For i As Integer = 0 To Count - 1
			Dim c As ExportDataColumnDefinition = Item(i)
			If c.Selected Then
				Remove(c)
				Insert(i - 1, c)
			End If
		Next i
	End Sub
	''' <summary>
	''' This mirrors MoveSelectedUp by scanning downward. For example, with [A,B,C,D] and B and C
	''' selected, the result is [A,D,B,C]. If the last item is selected, the method throws instead
	''' of moving anything.
	''' </summary>
	Public Sub MoveSelectedDown()
		If Count = 0 OrElse Item(Count - 1).Selected Then
			Throw New InvalidOperationException("Cannot move down.")
		End If

		For i As Integer = Count - 1 To 0 Step -1
			Dim c As ExportDataColumnDefinition = Item(i)
			If c.Selected Then
				Remove(c)
				Insert(i + 1, c)
			End If
		Next i
	End Sub

	Public Sub ShowSelected()
		For Each c As ExportDataColumnDefinition In Me.Where(Function(c1) c1.Selected)
			c.Visible = True
		Next c
	End Sub
	Public Sub HideSelected()
		For Each c As ExportDataColumnDefinition In Me.Where(Function(c1) c1.Selected)
			c.Visible = False
		Next c
	End Sub

	Public Sub ShowAll()
		For Each c As ExportDataColumnDefinition In Me
			c.Visible = True
		Next c
	End Sub
	Public Sub HideAll()
		For Each c As ExportDataColumnDefinition In Me
			c.Visible = False
		Next c
	End Sub

#Region " Clone "
	Public Function CloneMe() As Object Implements System.ICloneable.Clone
		Return Clone()
	End Function
	''' <summary>
	''' Each column is cloned, so editing the copy does not touch this list; the new list shares the
	''' fit model reference.
	''' </summary>
	Public Function Clone() As ExportDataColumnDefinitionList
		Return New ExportDataColumnDefinitionList((From c As ExportDataColumnDefinition In Me _
				Select cloned = c.Clone).ToList(), _predefinedType, _fitModelStatics, _currentModelbase)
	End Function
#End Region

	''' <summary>
	''' Replaces the content of other with the same column instances, not clones, so later edits to
	''' a column show in both lists.
	''' </summary>
	Public Sub CopyAllTo(ByVal other As ExportDataColumnDefinitionList)
		If other Is Nothing Then Throw New ArgumentNullException("other")

		other.Clear()
		For Each c As ExportDataColumnDefinition In Me
			other.Add(c)
		Next c
	End Sub
	''' <summary>
	''' Compares only position, visibility and the ordinal NameAndUnit; other column properties are
	''' ignored.
	''' </summary>
	Public Function VisibilityAndOrderEqual(ByVal other As ExportDataColumnDefinitionList) As Boolean
		If other Is Nothing OrElse other.Count <> Count Then
			Return False
		End If

		For i As Integer = 0 To Count - 1
			Dim c1 As ExportDataColumnDefinition = Item(i)
			Dim c2 As ExportDataColumnDefinition = other.Item(i)

			If Not c1.Visible.Equals(c2.Visible) _
					OrElse Not String.Equals(c1.NameAndUnit, c2.NameAndUnit, StringComparison.Ordinal) _
					Then
				Return False
			End If
		Next i

		Return True
	End Function

	''' <summary>
	''' Returns a new list that shares the column instances of the visible columns.
	''' </summary>
	Public Function GetVisibleColumns() As ExportDataColumnDefinitionList
		Return New ExportDataColumnDefinitionList((From c In Me Where c.Visible).ToList, _
			_predefinedType, _fitModelStatics, _currentModelbase)
	End Function


	''' <summary>
	''' The index counts only visible columns. For example, visible [A, CheckBox, B] gives 1 even if
	''' hidden columns come before A. Single throws unless exactly one visible checkbox column
	''' exists.
	''' </summary>
	Public Function GetVisibleCheckBoxIndex() As Integer
		Return Me.Where(Function(c) c.Visible) _
				.Select(Function(c, i) New With {c, i}) _
				.Where(Function(p) p.c.CellType = ColumnCellType.CheckBox) _
				.Select(Function(p) p.i).Single()

	End Function


#End Region

#Region " Column access "
	Public Function GetColumn(ByVal nameAndUnit As String) As ExportDataColumnDefinition
		' Throws when no column matches; GetColumnOrNothing returns Nothing instead.
		Return Me.Single(Function(c) String.Equals(c.NameAndUnit, nameAndUnit, StringComparison.Ordinal))
	End Function
	Public Function GetColumnOrNothing(ByVal nameAndUnit As String) As ExportDataColumnDefinition
		Return Me.FirstOrDefault(Function(c) String.Equals(c.NameAndUnit, nameAndUnit, StringComparison.Ordinal))
	End Function

#End Region

#Region " List update "

	''' <summary>
	''' Builds one column per distinct model parameter and places those columns in front of the
	''' columns already in the list.
	''' </summary>
	Public Sub UpdateColumns(ByVal modelFit As ModelBase)
		If modelFit Is Nothing Then
			Throw New ArgumentNullException("modelFit")
		End If

		' List with all intrinsic and user defined parameters in the current model
		Dim parametersTemplate As New List(Of TemplateParameterItem)
		Dim parameters As New List(Of ReportParameterItem)
		Dim newList As List(Of ExportDataColumnDefinition)


		' Fill the parametersTemplate list with parameters from modelFit.ParametersTemplate
		For Each item As TemplateParameterItem In modelFit.ParametersTemplate
			' Check if the item already exists in the parametersTemplate list
			Dim templateParameterItem As TemplateParameterItem = parametersTemplate.FirstOrDefault(Function(p) String.Equals(p.NameAndUnit, item.NameAndUnit, StringComparison.Ordinal))
			' Template parameters are de-duplicated by NameAndUnit, and a non-constant parameter
			' replaces a constant one with the same NameAndUnit.
			If templateParameterItem Is Nothing Then
				' The item did not exist, so add it to the parametersTemplate list.
				parametersTemplate.Add(item)
			Else
				' The item already existed. If the listed item is a constant parameter and this one is not, replace the list item
				If templateParameterItem.IsConstant AndAlso Not item.IsConstant Then
					parametersTemplate.Remove(templateParameterItem)
					parametersTemplate.Add(item)

				End If
			End If
		Next

		' Fill the parameters list with parameters from modelFit.ReportParameters
		For Each item As ReportParameterItem In modelFit.ReportParameters
			' Check if the item already exists in the parametersTemplate list.
			Dim templateParameterItem As TemplateParameterItem = parametersTemplate.FirstOrDefault(Function(p) String.Equals(p.NameAndUnit, item.Name, StringComparison.Ordinal))

			' Check if the item already exists in the parametersTemplate list under a different name
			If templateParameterItem Is Nothing Then
				' A report parameter is skipped when a template parameter's NameAndUnit equals its
				' Name, or when a template parameter's Name equals its Definition.
				templateParameterItem = parametersTemplate.FirstOrDefault(Function(p) String.Equals(p.Name, item.Definition, StringComparison.Ordinal))
			End If
			If templateParameterItem Is Nothing Then
				' The item does not exist, so add it to the parameters list
				parameters.Add(item)
			Else
				' The item already exists in parametersTemplate and doesn't need to be added
			End If
		Next

		' The sort is ordinal, so uppercase letters come first. For example, "KD" sorts before
		' "ka".
		parametersTemplate.Sort(Function(x, y) String.CompareOrdinal(x.NameAndUnit, y.NameAndUnit))

		newList = New List(Of ExportDataColumnDefinition)

		For Each Parameter In parametersTemplate
			newList.Add(ExportDataColumnDefinition.CreateParameterValueColumn(Parameter.Name, Parameter.Unit, False))
			' Global or local parameters get an extra standard error or t-value column, depending
			' on the current fit statistics. Any other fit statistics setting adds no extra
			' column.
			If Parameter.IsGlobal Or Parameter.IsLocal Then
				Select Case EvaluationManager.FitStatistics
					Case FitStatistics.StandardError
						newList.Add(ExportDataColumnDefinition.CreateParameterStandardErrorColumn(Parameter.Name, Parameter.Unit))
					Case FitStatistics.TValue
						newList.Add(ExportDataColumnDefinition.CreateParameterTValueColumn(Parameter.Name, Parameter.Unit))
				End Select
			End If
		Next

		' Report parameter columns get an empty unit. TrimStart with an empty character array
		' strips leading white space.
		newList.AddRange(From parameter In parameters Select ExportDataColumnDefinition.CreateParameterValueColumn(parameter.Name.TrimStart(New Char() {}), String.Empty, False))

		' The existing columns follow the new parameter columns. Re-adding goes through
		' CheckUniqueness, so an existing column whose NameAndUnit equals a generated one throws
		' after Clear has already emptied the list.
		newList.AddRange(Me)
		Clear()
		For Each c As ExportDataColumnDefinition In newList
			Add(c)
		Next c
	End Sub

	''' <summary>
	''' Makes the annotation columns follow annotationNames and returns True if any column was
	''' removed or added. A Nothing argument changes nothing.
	''' </summary>
	Public Function UpdateAnnotationColumns(ByVal annotationNames As IEnumerable(Of String)) As Boolean
		If annotationNames Is Nothing Then Return False

		Dim wasModified As Boolean = False

		Dim newList = (From a In annotationNames _
					   Select ExportDataColumnDefinition.CreateAnnotationColumn(a)).ToList()

		' Iterating backward keeps RemoveAt from shifting indexes that have not yet been visited.
		' Contains uses the equality defined by the column type.
		For i As Integer = Count - 1 To 0 Step -1
			If Item(i).ColumnType = ColumnType.Annotation Then
				If Not newList.Contains(Item(i)) Then
					RemoveAt(i)
					wasModified = True
				End If
			End If
		Next i

		For Each c As ExportDataColumnDefinition In newList
			If Not Contains(c) Then
				' Newly added annotation columns start visible and go to the end of the list.
				c.Visible = True
				Add(c)
				wasModified = True
			End If
		Next c

		Return wasModified
	End Function

#End Region

#Region " Collection overrides "

	''' <summary>
	''' Add and Insert both pass through here, so a Nothing item or a duplicate NameAndUnit throws
	''' before anything is stored.
	''' </summary>
	Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As ExportDataColumnDefinition)
		CheckUniqueness(item)
		MyBase.InsertItem(index, item)
	End Sub

	Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As ExportDataColumnDefinition)
		' The item being replaced is still in the list during the check, so setting a column with
		' the same NameAndUnit as the one it replaces also throws.
		CheckUniqueness(item)
		MyBase.SetItem(index, item)
	End Sub

#End Region

#Region " Helper "

	''' <summary>
	''' Kinetics gets Chi² and U-value columns, Affinity gets Chi² only, and the three summary-table
	''' types throw. Any other type gives an empty list.
	''' </summary>
	Private Shared Function CreatePredefinedColumns(ByVal predefinedType As PredefinedColumnsType, ByVal currentModelbase As ModelBase) As ExportDataColumnDefinitionList
		Dim isAffSummary As Boolean = False
		Dim isKinSummary As Boolean = False

		Select Case predefinedType
			Case PredefinedColumnsType.Affinity
				isAffSummary = True
				isKinSummary = False
			Case PredefinedColumnsType.Kinetics
				isAffSummary = False
				isKinSummary = True
			Case PredefinedColumnsType.KineticsSummaryTable
				Throw New NotImplementedException("predefined columns not implemented for KineticsSummaryTable")
			Case PredefinedColumnsType.KineticsSummaryKaKd
				Throw New NotImplementedException("predefined columns not implemented for KineticsSummaryKaKd")
			Case PredefinedColumnsType.KineticsSummaryKD
				Throw New NotImplementedException("predefined columns not implemented for KineticsSummaryKD")
		End Select

		Dim list As New List(Of ExportDataColumnDefinition)
		With list
			If isKinSummary Then
				.Add(ExportDataColumnDefinition.CreateParameterValueColumn("Chi²", "RU²", True))
				.Add(ExportDataColumnDefinition.CreateParameterValueColumn("U-value", "", True))
			End If
			If isAffSummary Then
				.Add(ExportDataColumnDefinition.CreateParameterValueColumn("Chi²", "RU²", True))
			End If
		End With

		For Each c As ExportDataColumnDefinition In list
			c.Predefined = False
		Next c

		' The list takes its fit statistics from the current EvaluationManager setting, not from
		' any stored value.
		Return New ExportDataColumnDefinitionList(list, predefinedType, EvaluationManager.FitStatistics, currentModelbase)

	End Function

	Private Sub CheckUniqueness(ByVal item As ExportDataColumnDefinition)
		' Names are compared ordinally, so "Chi²" and "chi²" count as different columns.
		If item Is Nothing OrElse Me.Any(Function(c) String.Equals(c.NameAndUnit, item.NameAndUnit, StringComparison.Ordinal)) Then
			Throw New InvalidOperationException("Item is not unique.")
		End If
	End Sub

	Private Shared Function ConvertModeToType(ByVal mode As EnumsAndHelp.KineticsAffinityMode) As PredefinedColumnsType
		' Screen and non-screen modes share the same column type; any other mode throws.
		Select Case mode
			Case EnumsAndHelp.KineticsAffinityMode.AffinityScreen
				Return PredefinedColumnsType.Affinity
			Case EnumsAndHelp.KineticsAffinityMode.Affinity
				Return PredefinedColumnsType.Affinity
			Case EnumsAndHelp.KineticsAffinityMode.KineticScreen
				Return PredefinedColumnsType.Kinetics
			Case EnumsAndHelp.KineticsAffinityMode.Kinetics
				Return PredefinedColumnsType.Kinetics
			Case Else
				Throw New InvalidOperationException()
		End Select
	End Function

	Private Shared Function CreateTemplateFileName(ByVal predefinedType As PredefinedColumnsType) As String
		Return Path.Combine(EvaluationManager.GetSpecialFolder(EvaluationManager.SpecialFolder.Template), _
				String.Format(_TEMPLATE_FILE_FORMAT, predefinedType.ToString()))
	End Function

	''' <summary>
	''' Returns Nothing when the template file is missing or holds no node matching the current fit,
	''' which makes callers fall back to factory columns.
	''' </summary>
	Private Shared Function OpenTemplateColumns(ByVal predefinedType As PredefinedColumnsType, ByVal currentModelbase As ModelBase) As ExportDataColumnDefinitionList
		Dim filename As String = CreateTemplateFileName(predefinedType)
		If Not File.Exists(filename) Then
			Return Nothing
		End If

		Dim mainSection As XmlSection
		Using [reader] = New StreamReader(filename, Encoding.UTF8)
			mainSection = New XmlSection([reader].ReadToEnd())
		End Using

		Dim fitModelSection As XmlSection = GetFitSpecificTemplateSection(mainSection, currentModelbase)
		If fitModelSection IsNot Nothing Then
			Return New ExportDataColumnDefinitionList(fitModelSection, predefinedType, currentModelbase)
		Else
			Return Nothing
		End If

	End Function

	''' <summary>
	''' Returns the first child whose model name, subset count and fit statistics all match, or
	''' Nothing. Errors are shown in a dialog and also give Nothing, so a malformed template behaves
	''' like a missing one.
	''' </summary>
	Private Shared Function GetFitSpecificTemplateSection(ByVal section As XmlSection, ByVal modelFit As ModelBase) As XmlSection
		Dim fitModelSection As XmlSection = Nothing
		Try
			If section IsNot Nothing AndAlso section.HasChildNodes Then
				Dim subSets As Integer = If(modelFit.CurveSet IsNot Nothing, modelFit.CurveSet.NoSubsets, 1)
				Dim cn As XmlNodeList = section.GetChildNodes()

				Dim modelSection As XmlNode = Nothing
				For Each x As XmlNode In cn
					If x.Attributes(_MODELNAME).Value = modelFit.ModelName _
							AndAlso CInt(x.Attributes(_NO_SUBSETS).Value) = subSets _
							AndAlso CInt(x.Attributes(_FITSTATISTICS).Value) = CInt(EvaluationManager.FitStatistics) Then
						modelSection = x
						Exit For
					End If
				Next x

				If modelSection IsNot Nothing Then
					fitModelSection = Util.CreateSection(modelSection)
				End If
			End If

		Catch ex As Exception
			ExceptionManager.Instance.ShowDialog(Nothing, ex)
		End Try
		Return fitModelSection
	End Function
#End Region

End Class
