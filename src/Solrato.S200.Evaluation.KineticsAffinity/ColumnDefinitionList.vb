' Holds the ordered set of table columns for a kinetics or affinity result view, and builds,
' updates, persists and queries that set. A list starts from one of three sources: the built-in
' columns for a PredefinedColumnsType, a per-type template XML file in the templates folder, or a
' saved XML section. CreateUpdatedColumns, UpdateAnnotationColumns and UpdateRmaxColumns then
' bring it in line with the current model fits and annotation names. Save writes each column with
' a running index that the XML constructor sorts on, so column order survives a round trip.
' InsertItem and SetItem reject Nothing and duplicate NameAndUnit values. GetValues and
' GetColumnValues turn model fits into display strings through each column's value and formatter
' delegates.
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports System.Text
Imports System.Xml
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.XmlManagement

''' <summary>
''' Represents a list of column definitions.
''' </summary>
Public Class ColumnDefinitionList
    Inherits Collection(Of ColumnDefinition)
    Implements ICloneable, IPlotColumnSettings

#Region " Constants "

    ''' <summary>
    ''' Element names for the wrapper that holds all columns and for each column inside it; Save
    ''' writes them and the XML constructor looks the wrapper up by the same name.
    ''' </summary>
    Private Const _COLUMNS_SECTION As String = "columns"
    Private Const _COLUMN_SECTION As String = "column"

    ''' <summary>
    ''' Attribute holding a column's zero-based position; Save writes 0, 1, 2, ... and the XML
    ''' constructor sorts on it, so column order does not depend on node order in the file.
    ''' </summary>
    Private Const _INDEX_ATTRIBUTE As String = "index"

    ''' <summary>
    ''' Names of the two child nodes that store the list-level settings next to the columns wrapper.
    ''' </summary>
    Private Const _DEFAULT_COLUMN_NAME_AND_UNIT_NODE As String = "defaultColumnNameAndUnit"
    Private Const _DISPLAY_DATA_POINT_LABELS_NODE As String = "displayDataPointLabels"

    ''' <summary>
    ''' Template file name pattern; {0} takes the PredefinedColumnsType member name, so Kinetics
    ''' gives ColumnsKinetics.xml.
    ''' </summary>
    Private Const _TEMPLATE_FILE_FORMAT As String = "Columns{0}.xml"

#End Region

#Region " Fields "

    ''' <summary>
    ''' Fixed for the list's lifetime. It selects the built-in columns and the template file, and
    ''' Clone, GetVisibleColumns and CreateUpdatedColumns pass it on to the lists they create.
    ''' </summary>
    Private ReadOnly _predefinedType As PredefinedColumnsType

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Fills a new list from the per-type template file if one exists, otherwise from the factory
    ''' columns. Each column is copied in through Add, so each one passes the uniqueness check.
    ''' DefaultColumnNameAndUnit and DisplayDataPointLabels keep their initial values here, not the
    ''' values held by the template list.
    ''' </summary>
    Public Sub New(predefinedType As PredefinedColumnsType,
                   modelFits As ICollection(Of ModelFit),
                   annotationNames As ICollection(Of String))
        _predefinedType = predefinedType

        For Each column As ColumnDefinition In CreateTemplateColumns(predefinedType, modelFits, annotationNames)
            Add(column)
        Next
    End Sub

    ''' <summary>
    ''' The Collection(Of T) base constructor wraps the given list as the backing store, so its
    ''' items are not passed through InsertItem; Clone, GetVisibleColumns, CreateUpdatedColumns and
    ''' CreatePredefinedColumns call it with lists they have just built.
    ''' </summary>
    Private Sub New(list As IList(Of ColumnDefinition),
                    predefinedType As PredefinedColumnsType)
        MyBase.New(list)

        _predefinedType = predefinedType
    End Sub

    ''' <summary>
    ''' Reads a list written by Save. The section must contain a columns child whose children each
    ''' carry an integer index attribute; columns are added in ascending index order, not in file
    ''' order.
    ''' </summary>
    Public Sub New(section As XmlSection,
                   predefinedType As PredefinedColumnsType)

        If section Is Nothing Then Throw New ArgumentNullException("section")
        _predefinedType = predefinedType

        ' Parsing uses the invariant culture, so indexes read the same on any machine. A
        ' non-integer index makes Int32.Parse throw, and equal indexes keep their file order
        ' because LINQ ordering is stable.
        Dim columnsSections = From n As XmlNode In section.GetSection(_COLUMNS_SECTION).GetChildNodes
                              Let topLevelSection = Util.CreateSection(n)
                              Order By Int32.Parse(topLevelSection.GetAttribute(_INDEX_ATTRIBUTE).Value,
                                                   NumberStyles.Integer,
                                                   NumberFormatInfo.InvariantInfo) Ascending
                              Select topLevelSection
        ' Built once and handed to every ColumnDefinition read from XML, instead of being rebuilt
        ' for each column.
        Dim predefinedColumns = CreatePredefinedColumns(predefinedType)

        For Each columnSection As XmlSection In columnsSections
            ' Add goes through InsertItem, so two saved columns with the same name and unit make
            ' loading throw InvalidOperationException.
            Add(New ColumnDefinition(columnSection, predefinedColumns))
        Next

        ' These settings are read after the columns; Save writes them in the same order, after the
        ' columns wrapper.
        DefaultColumnNameAndUnit = section.GetString(_DEFAULT_COLUMN_NAME_AND_UNIT_NODE)
        DisplayDataPointLabels = section.GetBoolean(_DISPLAY_DATA_POINT_LABELS_NODE)

    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' True when at least one visible column is a check-box column; test it before
    ''' GetVisibleCheckBoxIndex, which throws when there is none.
    ''' </summary>
    Public ReadOnly Property HasVisibleCheckBox As Boolean
        Get
            Return (From c As ColumnDefinition In Me
                    Where c.Visible AndAlso c.CellType = ColumnCellType.CheckBox).Any
        End Get
    End Property

    ''' <summary>
    ''' Key of the column that GetValues reads, compared ordinally with each column's NameAndUnit;
    ''' if no column matches, GetValues returns one empty string per fit.
    ''' </summary>
    Public Property DefaultColumnNameAndUnit As String = "Sample"

    ''' <summary>
    ''' Only stored, saved, cloned and copied by this class; nothing here reads it.
    ''' </summary>
    Public Property DisplayDataPointLabels As Boolean = False Implements IPlotColumnSettings.DisplayDataPointLabels

    Friend ReadOnly Property PredefinedType As PredefinedColumnsType
        Get
            Return Me._predefinedType
        End Get
    End Property

#End Region

#Region " Public Shared factory methods "

    ''' <summary>
    ''' Create a column list object for the given mode.
    ''' </summary>
    ''' <param name="mode">The evaluation mode; defines which column collection to create</param>
    ''' <param name="modelFits">A list of ModelFits.</param>
    ''' <param name="annotationNames">Names of annotations in the current view.</param>
    ''' <returns>
    ''' A newly created column definition list
    ''' </returns>
    Public Shared Function CreateForMode(mode As EnumsAndHelp.KineticsAffinityMode,
                                         modelFits As ICollection(Of ModelFit),
                                         annotationNames As ICollection(Of String)
                                         ) As ColumnDefinitionList
        ' Only the kinetic and affinity screen modes are accepted; ConvertModeToType throws
        ' InvalidOperationException for any other mode.
        Return New ColumnDefinitionList(ConvertModeToType(mode), modelFits, annotationNames)
    End Function

    ''' <summary>
    ''' Creates the column list for the given mode from the given XML section.
    ''' </summary>
    ''' <param name="section">The XML section.</param>
    ''' <param name="mode">The mode.</param>
    ''' <returns>The new column list; DefaultColumnNameAndUnit and DisplayDataPointLabels are set.</returns>
    Public Shared Function OpenForMode(section As XmlSection,
                                       mode As EnumsAndHelp.KineticsAffinityMode
                                       ) As ColumnDefinitionList
        ' Maps the mode to a type exactly as CreateForMode does, so the loaded columns are built
        ' against that type's built-in columns.
        Return New ColumnDefinitionList(section, ConvertModeToType(mode))
    End Function

    ''' <summary>
    ''' Create the factory columns for the given predefined type.
    ''' </summary>
    ''' <param name="predefinedType">The predefined type.</param>
    ''' <param name="modelFits">A list of ModelFits.</param>
    ''' <param name="annotationNames">Names of annotations in the current view.</param>
    ''' <returns>The column list for the given predefined type.</returns>
    Public Shared Function CreateFactoryColumns(predefinedType As PredefinedColumnsType,
                                                modelFits As ICollection(Of ModelFit),
                                                annotationNames As IEnumerable(Of String)
                                                ) As ColumnDefinitionList
        ' Builds a fresh built-in list. CreateUpdatedColumns adds annotation columns to it, then
        ' returns a new list with report-parameter and parameter columns appended after the kept
        ' columns.
        Dim cl As ColumnDefinitionList = CreatePredefinedColumns(predefinedType).CreateUpdatedColumns(modelFits,
                                                                                              annotationNames)
        'Must update the Rmax columns before going into the screen, otherwise index and count must be saved in
        'the template or in the view state.
        cl.UpdateRmaxColumns(modelFits)
        Return cl
    End Function

    ''' <summary>
    ''' Creates template columns for a particular column type.
    ''' </summary>
    ''' <param name="predefinedType">The column type.</param>
    ''' <param name="modelFits">A list of ModelFits.</param>
    ''' <param name="annotationNames">Names of annotations in the current view.</param>
    ''' <returns>
    ''' A new column definition list.
    ''' </returns>
    ''' <remarks>
    ''' If the template file exists, it will be loaded and updated with annotation columns. Otherwise, factory columns
    ''' will be created.
    ''' </remarks>
    Public Shared Function CreateTemplateColumns(predefinedType As PredefinedColumnsType,
                                                 modelFits As ICollection(Of ModelFit),
                                                 annotationNames As ICollection(Of String)
                                                 ) As ColumnDefinitionList
        ' OpenTemplateColumns returns Nothing only when the template file does not exist; a file
        ' that exists but cannot be read or parsed raises its exception here instead of falling
        ' back to factory columns.
        Dim template As ColumnDefinitionList = OpenTemplateColumns(predefinedType, modelFits,
                                                                   annotationNames)
        If template Is Nothing Then
            ' The factory path runs CreateUpdatedColumns, while the template path only refreshes
            ' annotation and Rmax columns, so fit parameter columns are added only when no
            ' template exists.
            Return CreateFactoryColumns(predefinedType, modelFits, annotationNames)
        Else
            Return template
        End If
    End Function

#End Region

#Region " Public methods "

    ''' <summary>
    ''' Save this column definition list to an XML section.
    ''' </summary>
    ''' <param name="section">The section to save to.</param>
    Public Sub Save(section As XmlSection)
        If section Is Nothing Then Throw New ArgumentNullException("section")

        ' All new sections are created in the target section's own document so they can be
        ' attached to it.
        Dim doc As XmlDocument = section.Document

        Dim columnsSection As XmlSection = Util.CreateSection(_COLUMNS_SECTION, doc)
        ' j is the running position written as the index attribute, equal to the column's current
        ' position in this list.
        Dim j As Integer = 0
        For Each cf As ColumnDefinition In Me
            Dim topLevelSection As XmlSection = Util.CreateSection(_COLUMN_SECTION, doc)
            ' The column writes its own content first, and the index attribute is then added to
            ' the same element.
            cf.Save(topLevelSection)
            topLevelSection.AddAttribute(_INDEX_ATTRIBUTE, j)
            columnsSection.AddChildSection(topLevelSection)
            j += 1
        Next cf

        ' The columns wrapper is attached only once it holds every column, followed by the two
        ' list-level settings.
        section.AddChildSection(columnsSection)
        section.AddChildNode(_DEFAULT_COLUMN_NAME_AND_UNIT_NODE,
                             DefaultColumnNameAndUnit,
                             XmlSectionValueNodeType.String)
        section.AddChildNode(_DISPLAY_DATA_POINT_LABELS_NODE, DisplayDataPointLabels)
    End Sub

    ''' <summary>
    ''' Save as the template columns for this type.
    ''' </summary>
    Public Sub SaveTemplateColumns()
        ' Overwrites any existing template for this type; the next CreateTemplateColumns or public
        ' constructor call for the same type loads it.
        Dim fileName As String = CreateTemplateFileName(Me._predefinedType)

        ' The root has the same element name as the wrapper that Save adds inside it;
        ' OpenTemplateColumns later hands the parsed root to the XML constructor, which looks for
        ' that inner wrapper.
        Dim section As XmlSection = Util.CreateSection(_COLUMNS_SECTION, New XmlDocument)
        Save(section)
        'Use a StreamWriter instead of XMLDocument's Save method to prevent a self-closing root tag.
        Using writer As New StreamWriter(fileName, False, Encoding.UTF8)
            writer.Write(section.ToXml())
        End Using
    End Sub

    Public Sub SelectAll()
        For Each c As ColumnDefinition In Me
            c.Selected = True
        Next
    End Sub

    Public Sub DeselectAll()
        For Each c As ColumnDefinition In Me
            c.Selected = False
        Next
    End Sub

    ''' <summary>
    ''' Move selected columns up one place.
    ''' </summary>
    Public Sub MoveSelectedUp()
        ' Precondition: at least one column, and the first column not selected, since a selected
        ' first column has nowhere to go.
        If Me.Count = 0 OrElse Me.Item(0).Selected Then
            Throw New InvalidOperationException("Cannot move up.")
        End If

        ' Walks forward so that a selected block moves as a unit: A, B*, C* becomes B, A, C and
        ' then B, C, A. The column pushed aside always lands on the current index, which is never
        ' visited again, so no column moves twice.
        For i As Integer = 0 To Me.Count - 1
            Dim col As ColumnDefinition = Me.Item(i)

            If Not col.Selected Then
                Continue For
            End If

            ' Remove must come before Insert, because InsertItem's uniqueness check would reject
            ' the column while it is still in the list.
            Me.Remove(col)
            Me.Insert(i - 1, col)
        Next
    End Sub

    ''' <summary>
    ''' Move selected columns down one place.
    ''' </summary>
    Public Sub MoveSelectedDown()
        ' Mirror of MoveSelectedUp: needs a non-empty list whose last column is not selected.
        If Me.Count = 0 OrElse Me.Item(Me.Count - 1).Selected Then
            Throw New InvalidOperationException("Cannot move down.")
        End If

        ' Walks backward so that a selected block keeps its order while sliding down: A*, B*, C
        ' becomes A, C, B and then C, A, B.
        For i As Integer = Me.Count - 1 To 0 Step -1
            Dim col As ColumnDefinition = Me.Item(i)

            If Not col.Selected Then
                Continue For
            End If

            ' Same Remove-then-Insert order as in MoveSelectedUp, for the same uniqueness reason.
            Me.Remove(col)
            Me.Insert(i + 1, col)
        Next
    End Sub

    Public Sub ShowSelected()
        For Each c As ColumnDefinition In From col As ColumnDefinition In Me
                                          Where col.Selected
            c.Visible = True
        Next
    End Sub

    Public Sub HideSelected()
        For Each c As ColumnDefinition In From col As ColumnDefinition In Me
                                          Where col.Selected
            c.Visible = False
        Next
    End Sub

    Public Sub ShowAll()
        For Each c As ColumnDefinition In Me
            c.Visible = True
        Next
    End Sub

    Public Sub HideAll()
        For Each c As ColumnDefinition In Me
            c.Visible = False
        Next
    End Sub

    ''' <summary>
    ''' ICloneable entry point; returns the typed Clone below.
    ''' </summary>
    Public Function CloneMe() As Object Implements ICloneable.Clone
        Return Me.Clone()
    End Function

    ''' <summary>
    ''' Builds the copy from each column's own Clone rather than sharing column objects, unlike
    ''' CopyAllTo. The copy also gets the predefined type and both list-level settings, and the
    ''' private constructor wraps the new list directly.
    ''' </summary>
    Public Shadows Function Clone() As ColumnDefinitionList
        Return New ColumnDefinitionList((From cf As ColumnDefinition In Me
                                         Select clonedColumn = cf.Clone).ToList(),
                                        Me._predefinedType) With {
            .DefaultColumnNameAndUnit = Me.DefaultColumnNameAndUnit,
            .DisplayDataPointLabels = Me.DisplayDataPointLabels
        }
    End Function

    ''' <summary>
    ''' Copy all our properties to the other column definition list.
    ''' </summary>
    ''' <param name="other">The other column definition list.</param>
    Public Sub CopyAllTo(other As ColumnDefinitionList)
        If other Is Nothing Then Throw New ArgumentNullException("other")

        ' The other list is emptied and then receives the same column objects, not copies, so a
        ' later change to a column shows through both lists. Each Add is checked for uniqueness,
        ' and the other list keeps its own read-only predefined type.
        other.Clear()
        For Each cf As ColumnDefinition In Me
            other.Add(cf)
        Next
        other.DefaultColumnNameAndUnit = Me.DefaultColumnNameAndUnit
        other.DisplayDataPointLabels = Me.DisplayDataPointLabels
    End Sub

    ''' <summary>
    ''' Returns true if the visibility and order of the columns match the given column definition list.
    ''' </summary>
    ''' <param name="other">The other column definition list.</param>
    ''' <returns>True if the visibility and order match.</returns>
    Public Function VisibilityAndOrderEqual(other As ColumnDefinitionList) As Boolean
        ' Lists of different length never match. Otherwise each position must agree on Visible and
        ' on NameAndUnit, compared ordinally. Selection, other column settings and the list-level
        ' settings are not compared.
        If other Is Nothing OrElse other.Count <> Me.Count Then Return False

        For i As Integer = 0 To Me.Count - 1
            Dim myCol As ColumnDefinition = Me.Item(i)
            Dim otherCol As ColumnDefinition = other.Item(i)

            If Not myCol.Visible.Equals(otherCol.Visible) OrElse
               Not String.Equals(myCol.NameAndUnit, otherCol.NameAndUnit, StringComparison.Ordinal) Then

                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' The result shares the visible column objects with this list. Only the predefined type is
    ''' passed on, so its list-level settings are the defaults.
    ''' </summary>
    Public Function GetVisibleColumns() As ColumnDefinitionList
        Return New ColumnDefinitionList((From c As ColumnDefinition In Me
                                         Where c.Visible).ToList,
                                        Me._predefinedType)
    End Function

    ''' <summary>
    ''' Returns the check-box column's position counted among visible columns only. For X hidden, Y
    ''' visible and a visible check-box column after them, the result is 1, not 2. Single throws
    ''' InvalidOperationException when there is no visible check-box column or more than one.
    ''' </summary>
    Public Function GetVisibleCheckBoxIndex() As Integer
        Return (From p In (From c As ColumnDefinition In Me
                           Where c.Visible).Select(Function(c As ColumnDefinition, i As Integer) New With {c, i})
                Where p.c.CellType = ColumnCellType.CheckBox
                Select p.i).Single
    End Function

    ''' <summary>
    ''' Get the column definition with the specified name and unit.
    ''' </summary>
    ''' <param name="nameAndUnit">The name and unit.</param>
    ''' <returns>The column definition.</returns>
    ''' <exception cref="System.InvalidOperationException">
    ''' The column is not found, or more than one column is found.
    ''' </exception>
    Public Function GetColumn(nameAndUnit As String) As ColumnDefinition
        ' The comparison is ordinal, so a key that differs only in letter case or unit text finds
        ' nothing and Single throws.
        Return (From c As ColumnDefinition In Me
                Where String.Equals(c.NameAndUnit, nameAndUnit, StringComparison.Ordinal)).Single
    End Function

    ''' <summary>
    ''' Get the column definition with the specified name and unit.
    ''' </summary>
    ''' <param name="nameAndUnit">The name and unit.</param>
    ''' <returns>Nothing if not found, else the first matching column definition.</returns>
    Public Function GetColumnOrNothing(nameAndUnit As String) As ColumnDefinition
        ' Same ordinal match as GetColumn, but returns Nothing instead of throwing;
        ' GetColumnValues relies on this to fall back to empty strings.
        Return (From c As ColumnDefinition In Me
                Where String.Equals(c.NameAndUnit, nameAndUnit, StringComparison.Ordinal)).FirstOrDefault()
    End Function

#Region " Create and update column definition lists "

    ''' <summary>
    ''' Create an updated column definition list for the given column definition list.
    ''' </summary>
    ''' <param name="modelFits">A collection of ModelFits.</param>
    ''' <param name="annotationNames">Names of annotations in the current view.</param>
    ''' <returns>A new column definition list with the existing columns, new parameters and annotations.</returns>
    Public Function CreateUpdatedColumns(modelFits As IEnumerable(Of ModelFit),
                                         annotationNames As IEnumerable(Of String)
                                         ) As ColumnDefinitionList
        If modelFits Is Nothing Then Throw New ArgumentNullException("modelFits")
        If annotationNames Is Nothing Then Throw New ArgumentNullException("annotationNames")

        ' Materialized once because the fits are enumerated several times below.
        ' UpdateAnnotationColumns below changes this list itself, not only the returned one.
        Dim modelsList As List(Of ModelFit) = modelFits.ToList

        'Add new annotation columns.
        UpdateAnnotationColumns(annotationNames)

        'Get unique TemplateParameterItems.
        Dim templateParameters As New List(Of TemplateParameterItem)()
        ' Only parameters that the fit's model reports as unique become candidates; fits without a
        ' model are skipped.
        For Each item As ModelFit In From m As ModelFit In modelsList
                                     Where m.ModelBase IsNot Nothing
            For Each t As TemplateParameterItem In item.ModelBase.ParametersTemplate
                If item.ModelBase.IsParameterUnique(t) Then
                    ' Duplicates are found by NameAndUnit. When a parameter is constant in one fit
                    ' and fitted in another, the fitted one wins: ka constant in fit 1 and fitted
                    ' in fit 2 keeps fit 2's item, so standard-error and t-value columns are made
                    ' for ka. A constant item never replaces a fitted one.
                    Dim found As TemplateParameterItem =
                            (From p As TemplateParameterItem In templateParameters
                             Where String.Equals(p.NameAndUnit, t.NameAndUnit, StringComparison.Ordinal)
                            ).FirstOrDefault()
                    If found Is Nothing Then
                        templateParameters.Add(t)
                    ElseIf found.IsConstant AndAlso Not t.IsConstant Then
                        templateParameters.Remove(found)
                        templateParameters.Add(t)
                    End If
                End If
            Next
        Next

        ' An ordinal sort by NameAndUnit gives the new parameter columns a fixed,
        ' culture-independent order; uppercase letters sort before lowercase, so KD comes before
        ' ka.
        templateParameters.Sort(Function(x As TemplateParameterItem,
                                         y As TemplateParameterItem) _
            String.CompareOrdinal(x.NameAndUnit, y.NameAndUnit))

        'Get non-special report parameters.
        Dim reportParameters As List(Of ColumnDefinition) =
                (From rp As String In (From f As ModelBase In (From f As ModelFit In modelsList
                                        Where f.ModelBase IsNot Nothing
                                        Select f.ModelBase)
                                       From r As ReportParameterItem In f.NonSpecialReportParameters
                                       Select r.Name
                                      ).Distinct
                 Where Not templateParameters.Any(Function(t As TemplateParameterItem) _
                                                  String.Equals(t.Name, rp, StringComparison.Ordinal))
                 Select ColumnDefinition.CreateReportParameterValueColumn(rp)
                ).ToList

        'Add parameter columns from template parameters.
        For Each t As TemplateParameterItem In templateParameters
            ' Report parameter names are collected across all fits without duplicates, and any
            ' name that matches a template parameter's Name is dropped, regardless of unit. Their
            ' value columns come first; each template parameter then adds a value column, plus
            ' standard-error and t-value columns when it is not constant.
            reportParameters.Add(
                ColumnDefinition.CreateParameterValueColumn(t.Name, t.Unit))
            If Not t.IsConstant Then
                reportParameters.Add(
                    ColumnDefinition.CreateParameterStandardErrorColumn(t.Name, t.Unit))
                reportParameters.Add(
                    ColumnDefinition.CreateParameterTValueColumn(t.Name, t.Unit))
            End If
        Next

        'Only take brand new report parameters.
        Dim newParameters As List(Of ColumnDefinition) =
                (From p As ColumnDefinition In reportParameters
                 Where Not (From c As ColumnDefinition In Me Where c.Equals(p)).Any).ToList

        '1) Add new report parameters (new parameters not handled by the template)
        '2) Add existing report parameters (whether handled by template or not)
        '3) Add parameters handled by the template
        Dim result As List(Of ColumnDefinition) =
                (From c As ColumnDefinition In Me
                 Where c.Predefined OrElse
                       c.ColumnType = ColumnType.Annotation OrElse
                       c.ColumnType = ColumnType.RmaxCurve OrElse
                       (From p As ColumnDefinition In reportParameters
                        Where c.Equals(p)).Any).Union(newParameters
                ).ToList

        ' newParameters holds the parameter columns that no existing column Equals. result keeps
        ' the existing columns, in their current order, that are predefined, annotation,
        ' Rmax-curve or still match a current parameter column, and then appends the new ones.
        ' Parameter columns that no fit produces any more are dropped, Union removes duplicates
        ' under the columns' equality, and both list-level settings are carried over.
        Return New ColumnDefinitionList(result, Me._predefinedType) With {
            .DefaultColumnNameAndUnit = Me.DefaultColumnNameAndUnit,
            .DisplayDataPointLabels = Me.DisplayDataPointLabels
        }
    End Function

    ''' <summary>
    ''' Update the column definition list with the given annotation names.
    ''' </summary>
    ''' <param name="annotationNames">Names of annotations in the current view.</param>
    ''' <returns>True if there was a change, else false.</returns>
    Public Function UpdateAnnotationColumns(annotationNames As IEnumerable(Of String)) As Boolean
        ' Builds the wanted annotation columns from the names and then reconciles the list in two
        ' passes, removals first.
        Dim changed As Boolean = False

        Dim annotationColumns As List(Of ColumnDefinition) =
                (From names As String In annotationNames
                 Select ColumnDefinition.CreateAnnotationColumn(names)
                ).ToList

        'Remove unnecessary columns.
        For i As Integer = Me.Count - 1 To 0 Step -1
            ' Runs backward so that RemoveAt does not shift columns that are still to be checked;
            ' Contains matches through the columns' own equality.
            If Me.Item(i).ColumnType = ColumnType.Annotation AndAlso
                    Not annotationColumns.Contains(Me.Item(i)) Then
                Me.RemoveAt(i)
                changed = True
            End If
        Next

        'Add necessary columns.
        For Each itemToAdd As ColumnDefinition In annotationColumns
            ' New annotation columns are made visible and appended at the end, and existing ones
            ' keep their place and visibility. A name repeated in annotationNames is added only
            ' once, because its second copy is already contained.
            If Not Me.Contains(itemToAdd) Then
                itemToAdd.Visible = True
                Me.Add(itemToAdd)
                changed = True
            End If
        Next

        ' CreateUpdatedColumns and OpenTemplateColumns ignore this result; other callers can use
        ' it to decide whether to refresh.
        Return changed
    End Function

#End Region

#Region " Get values "

    ''' <summary>
    ''' Get values from the given model fits for the default column.
    ''' </summary>
    ''' <param name="modelFits">The model fits.</param>
    ''' <returns>The values as strings.</returns>
    Public Function GetValues(modelFits As IEnumerable(Of ModelFit)) As IEnumerable(Of String) _
        Implements IPlotColumnSettings.GetValues
        ' The column is looked up by DefaultColumnNameAndUnit on every call, so changing that
        ' property changes which column later calls read.
        Return GetColumnValues(modelFits, DefaultColumnNameAndUnit)
    End Function

    ''' <summary>
    ''' Get values from the given model fits for the specified column.
    ''' </summary>
    ''' <param name="modelFits">The model fits.</param>
    ''' <param name="nameAndUnit">The column name and unit.</param>
    ''' <returns>The values as strings or empty strings if the column does not exist.</returns>
    Public Function GetColumnValues(modelFits As IEnumerable(Of ModelFit), nameAndUnit As String) As IEnumerable(Of String)
        ' The column is looked up now, but the returned queries are deferred. Values are computed
        ' only when the caller enumerates them, again on each enumeration, giving one string per
        ' fit in the fits' order.
        Dim col As ColumnDefinition = GetColumnOrNothing(nameAndUnit)
        If col Is Nothing Then
            ' With no matching column the caller still gets one entry per fit, each an empty
            ' string, so results line up with the fits.
            Return From p As ModelFit In modelFits
                   Select String.Empty
        Else
            Return From p As ModelFit In modelFits
                   Select ColumnDefinitionList.GetValueAsString(col, p)
        End If
    End Function

    ''' <summary>
    ''' Precedence: the column's formatter if it has one, then the numeric value in the current
    ''' culture, then the text. A result with neither a value nor text, and no formatter, yields
    ''' Nothing rather than an empty string.
    ''' </summary>
    Private Shared Function GetValueAsString(column As ColumnDefinition, p As ModelFit) As String
        Dim resultValue As ParameterResult = column.GetValue(p)
        Dim resultValueAsText As String = Nothing
        If column.HasFormatter Then
            resultValueAsText = column.GetFormattedValue(resultValue)
        ElseIf resultValue.HasValue Then
            resultValueAsText =
                resultValue.Value.ToString(
                    NumberFormatInfo.CurrentInfo)
        ElseIf resultValue.HasText Then
            resultValueAsText = resultValue.Text
        End If
        Return resultValueAsText
    End Function

#End Region

#End Region

#Region " Collection overrides "

    ''' <summary>
    ''' Every Add and Insert passes through here, so a Nothing item or a NameAndUnit already present
    ''' throws InvalidOperationException.
    ''' </summary>
    Protected Overrides Sub InsertItem(index As Integer, item As ColumnDefinition)
        CheckUniqueness(item)

        MyBase.InsertItem(index, item)
    End Sub

    ''' <summary>
    ''' The check runs against all current items, including the one at index, so replacing a column
    ''' with one that has the same name and unit also throws.
    ''' </summary>
    Protected Overrides Sub SetItem(index As Integer, item As ColumnDefinition)
        CheckUniqueness(item)

        MyBase.SetItem(index, item)
    End Sub

#End Region

#Region " Private methods "

    ''' <summary>
    ''' Create the predefined column list for the given type.
    ''' </summary>
    ''' <param name="predefinedType">The type to use.</param>
    ''' <returns>The column definition list containing all predefined columns for the given type.</returns>
    Private Shared Function CreatePredefinedColumns(predefinedType As PredefinedColumnsType) As ColumnDefinitionList
        ' Columns collected here stay hidden when the first block is made visible below: t 1/2
        ' (rate types only) and Ligand Level.
        Dim divideByTemAveColumnNames As New List(Of ColumnDefinition)
        Dim hasControlRmax As Boolean = False
        Dim hasRate As Boolean = False

        ' Affinity and KineticsSummaryKD get the control-Rmax and adjustment columns, Kinetics and
        ' KineticsSummaryKaKd get the rate columns, and KineticsSummaryTable gets both; any other
        ' type gets neither.
        Select Case predefinedType
            Case PredefinedColumnsType.Affinity, PredefinedColumnsType.KineticsSummaryKD
                hasControlRmax = True
                hasRate = False
            Case PredefinedColumnsType.Kinetics, PredefinedColumnsType.KineticsSummaryKaKd
                hasControlRmax = False
                hasRate = True
            Case PredefinedColumnsType.KineticsSummaryTable
                hasControlRmax = True
                hasRate = True
        End Select

        Dim cols As New List(Of ColumnDefinition)
        With cols
            ' Only the summary table has the check-box column, and it comes first; its value is
            ' the text 1 or 0 from the fit's summary check state.
            If predefinedType = PredefinedColumnsType.KineticsSummaryTable Then
                .Add(New ColumnDefinition With {
                    .Name = "Show",
                    .Unit = "",
                    .Alignment = ColumnAlignment.Center,
                    .ValueDelegate = _
                        Function(m As ModelFit, n As String, u As String) _
                            New ParameterResult(If(m.IsCheckedInKineticsSummary, "1", "0")),
                    .CellType = ColumnCellType.CheckBox
                })
            End If

            .Add(New ColumnDefinition With {
                .Name = "Sample",
                .Unit = "",
                .Alignment = ColumnAlignment.Left,
                .ValueDelegate = Function(m As ModelFit, n As String, u As String) New ParameterResult(m.Sample)
            })

            ' ka, kd and t 1/2 are ordinary parameter value columns; only t 1/2 gets a time
            ' formatter, and it starts hidden.
            If hasRate Then
                .Add(ColumnDefinition.CreateParameterValueColumn("ka", "1/Ms"))
                .Add(ColumnDefinition.CreateParameterValueColumn("kd", "1/s"))
                .Add(ColumnDefinition.CreateParameterValueColumn("t 1/2", "s"))
                .Last.FormatterDelegate = _
                    Function(r As ParameterResult) Util.ParamValueString(EnumsAndHelp.PrmFormat.Time, r)
                divideByTemAveColumnNames.Add(.Last)
            End If

            ' KD and Rmax are present for every type; this Rmax column is the anchor that
            ' UpdateRmaxColumns replaces when it is visible.
            .Add(ColumnDefinition.CreateParameterValueColumn("KD", "M"))
            .Add(ColumnDefinition.CreateParameterValueColumn("Rmax", "RU"))

            ' Shows the adjusted Rmax only when the fit has results, the model has a constant Rmax
            ' and adjustment results exist. The formatter separates the two missing cases: N/A
            ' when the parameter is not available, blank when the fit itself is not. A value of
            ' 12.34 shows as 12.3, with the current culture's decimal separator.
            If hasControlRmax Then
                .Add(New ColumnDefinition With {
                    .Name = "Control Rmax",
                    .Unit = "RU/100 Da",
                    .Alignment = ColumnAlignment.Right,
                    .ValueDelegate = Function(m As ModelFit,
                                              n As String,
                                              u As String) _
                                                      As ParameterResult
                                         If m.HasResults Then
                                             If m.ModelBase.HasConstRmax AndAlso _
                                                     m.ModelBase.AdjustmentResults IsNot Nothing Then
                                                 Return New ParameterResult(m.ModelBase.AdjustmentResults.AdjustedRmax, EnumsAndHelp.PrmFormat.Response)
                                             Else
                                                 Return New ParameterResult(ParameterResultStatus.ParameterNotAvailable)
                                             End If
                                         Else
                                             Return New ParameterResult(ParameterResultStatus.FitNotAvailable)
                                         End If
                                     End Function,
                    .FormatterDelegate = Function(r As ParameterResult) As String
                                             If r.HasValue Then
                                                 Return r.Value.ToString("0.0", NumberFormatInfo.CurrentInfo)
                                             ElseIf r.Status = ParameterResultStatus.ParameterNotAvailable Then
                                                 Return "N/A"
                                             Else
                                                 Return ""
                                             End If
                                         End Function
                })
            End If

            ' Chi-squared column with the same N/A-versus-blank split; G3 keeps three significant
            ' digits, so 0.012345 shows as 0.0123 and 12345.6 as 1.23E+04.
            .Add(New ColumnDefinition With {
                .Name = "Chi" & ChrW(&HB2),
                .Unit = "RU" & ChrW(&HB2),
                .Alignment = ColumnAlignment.Right,
                .ValueDelegate = Function(m As ModelFit,
                                          n As String,
                                          u As String) _
                                                  As ParameterResult
                                     If m.HasResults Then
                                         If Not Double.IsNaN(m.ModelBase.NumericChi2) Then
                                             Return New ParameterResult(m.ModelBase.NumericChi2)
                                         Else
                                             Return New ParameterResult(ParameterResultStatus.ParameterNotAvailable)
                                         End If
                                     Else
                                         Return New ParameterResult(ParameterResultStatus.FitNotAvailable)
                                     End If
                                 End Function,
                .FormatterDelegate = Function(r As ParameterResult) As String
                                         If r.HasValue Then
                                             Return r.Value.ToString("G3", NumberFormatInfo.CurrentInfo)
                                         ElseIf r.Status = ParameterResultStatus.ParameterNotAvailable Then
                                             Return "N/A"
                                         Else
                                             Return ""
                                         End If
                                     End Function
            })

            .Add(New ColumnDefinition With {
                .Name = "Ligand",
                .Unit = "",
                .Alignment = ColumnAlignment.Left,
                .ValueDelegate = Function(m As ModelFit, n As String, u As String) New ParameterResult(m.Ligand)
            })
            ' A NaN ligand level counts as not available. The value is formatted as a response
            ' and, like t 1/2, starts hidden.
            .Add(New ColumnDefinition With {
                .Name = "Ligand Level",
                .Unit = "RU",
                .Alignment = ColumnAlignment.Right,
                .ValueDelegate = Function(m As ModelFit,
                                          n As String,
                                          u As String) _
                                                  As ParameterResult
                                     If Not Double.IsNaN(m.LigandLevel) Then
                                         Return New ParameterResult(m.LigandLevel)
                                     Else
                                         Return New ParameterResult(ParameterResultStatus.ParameterNotAvailable)
                                     End If
                                 End Function,
                .FormatterDelegate = Function(r As ParameterResult) Util.ParamValueString(EnumsAndHelp.PrmFormat.Response, r)
            })
            divideByTemAveColumnNames.Add(.Last)

            .Add(New ColumnDefinition With {
                .Name = "Model",
                .Unit = "",
                .Alignment = ColumnAlignment.Left,
                .ValueDelegate = Function(m As ModelFit, n As String, u As String) New ParameterResult(m.Model)
            })
            .Add(New ColumnDefinition With {
                .Name = "Curve",
                .Unit = "",
                .Alignment = ColumnAlignment.Left,
                .ValueDelegate = Function(m As ModelFit, n As String, u As String) New ParameterResult(m.Curve)
            })
            ' Only the file name part of the fit's path is shown, without directories.
            .Add(New ColumnDefinition With {
                .Name = "Evaluation File",
                .Unit = "",
                .Alignment = ColumnAlignment.Left,
                .ValueDelegate = _
                    Function(m As ModelFit, n As String, u As String) _
                        New ParameterResult(Path.GetFileName(m.FileName))
            })
            .Add(New ColumnDefinition With {
                .Name = "Status",
                .Unit = "",
                .Alignment = ColumnAlignment.Left,
                .ValueDelegate = Function(m As ModelFit, n As String, u As String) New ParameterResult(m.FitStatusAsString),
                .FormatterDelegate = Function(r As ParameterResult) r.Text
            })
            .Add(New ColumnDefinition With {
                .Name = "Image File",
                .Unit = "",
                .Alignment = ColumnAlignment.Left,
                .ValueDelegate = Function(m As ModelFit, n As String, u As String) New ParameterResult(m.ImageFile)
            })
        End With

        ' Every column added so far, except the two collected above, is made visible; columns
        ' added after this point are left at their initial visibility.
        For Each newParam As ColumnDefinition In cols.Except(divideByTemAveColumnNames)
            newParam.Visible = True
        Next

        With cols
            ' Three adjustment columns for the types with control Rmax. Each one needs an affinity
            ' model with a constant Rmax and adjustment settings, otherwise the parameter is not
            ' available. Use Adjustment shows Yes or No, and the other two show the text N/A when
            ' adjustment is disabled.
            If hasControlRmax Then
                .Add(New ColumnDefinition With {
                    .Name = "Use Adjustment",
                    .Unit = "",
                    .Alignment = ColumnAlignment.Left,
                    .ValueDelegate = _
                    Function(m As ModelFit, n As String, u As String) _
                                                 As ParameterResult
                                         Dim affinityModel As ModelAffinity = TryCast(m.ModelBase, ModelAffinity)
                                         If affinityModel IsNot Nothing AndAlso _
                                                 affinityModel.HasConstRmax AndAlso _
                                                 affinityModel.AdjustmentSettings IsNot Nothing Then
                                             Return _
                                                     New ParameterResult(
                                                         If(affinityModel.AdjustmentSettings.AdjustmentEnabled, "Yes",
                                                            "No"))
                                         Else
                                             Return New ParameterResult(ParameterResultStatus.ParameterNotAvailable)
                                         End If
                                     End Function
                })

                .Add(New ColumnDefinition With {
                    .Name = "Positive Control",
                    .Unit = "",
                    .Alignment = ColumnAlignment.Left,
                    .ValueDelegate = _
                    Function(m As ModelFit, n As String, u As String) _
                                                 As ParameterResult
                                         Dim affinityModel As ModelAffinity = TryCast(m.ModelBase, ModelAffinity)
                                         If affinityModel IsNot Nothing AndAlso _
                                                 affinityModel.HasConstRmax AndAlso _
                                                 affinityModel.AdjustmentSettings IsNot Nothing Then
                                             If affinityModel.AdjustmentSettings.AdjustmentEnabled Then
                                                 Return New ParameterResult(affinityModel.AdjustmentSettings.PositiveControlName)
                                             Else
                                                 Return New ParameterResult("N/A")
                                             End If
                                         Else
                                             Return New ParameterResult(ParameterResultStatus.ParameterNotAvailable)
                                         End If
                                     End Function
                })

                .Add(New ColumnDefinition With {
                    .Name = "Adjustment Fitting Function",
                    .Unit = "",
                    .Alignment = ColumnAlignment.Left,
                    .ValueDelegate = _
                    Function(m As ModelFit, n As String, u As String) _
                                                 As ParameterResult
                                         Dim affinityModel As ModelAffinity = TryCast(m.ModelBase, ModelAffinity)
                                         If affinityModel IsNot Nothing AndAlso _
                                                 affinityModel.HasConstRmax AndAlso _
                                                 affinityModel.AdjustmentSettings IsNot Nothing Then
                                             If affinityModel.AdjustmentSettings.AdjustmentEnabled Then
                                                 Return New ParameterResult(affinityModel.AdjustmentSettings.ModelName)
                                             Else
                                                 Return New ParameterResult("N/A")
                                             End If
                                         Else
                                             Return New ParameterResult(ParameterResultStatus.ParameterNotAvailable)
                                         End If
                                     End Function
                })
            End If

            .Add(New ColumnDefinition With {
                .Name = "MW",
                .Unit = "Da",
                .Alignment = ColumnAlignment.Right,
                .ValueDelegate = Function(m As ModelFit,
                                          n As String,
                                          u As String) _
                                                  As ParameterResult
                                     ' A missing molecular weight is reported as not available;
                                     ' this formatter has no blank case, so it shows N/A.
                                     Dim molWt As Double? = m.MolecularWeight
                                     If molWt.HasValue Then
                                         Return New ParameterResult(molWt.Value)
                                     Else
                                         Return New ParameterResult(ParameterResultStatus.
                                                                        ParameterNotAvailable)
                                     End If
                                 End Function,
                .FormatterDelegate = Function(r As ParameterResult) As String
                                         If r.HasValue Then
                                             Return r.Value.ToString(NumberFormatInfo.CurrentInfo)
                                         Else
                                             Return "N/A"
                                         End If
                                     End Function
            })

            .Add(New ColumnDefinition With {
                .Name = "File Number",
                .Unit = "",
                .Alignment = ColumnAlignment.Center,
                .ValueDelegate = Function(m As ModelFit,
                                          n As String,
                                          u As String) _
                                                  As ParameterResult
                                     ' A file number of -1 is reported as not available; any other
                                     ' number is shown as a value.
                                     Dim fileNo As Integer = m.Key.FileNumber
                                     If fileNo <> -1 Then
                                         Return New ParameterResult(CDbl(fileNo))
                                     Else
                                         Return New ParameterResult(ParameterResultStatus.ParameterNotAvailable)
                                     End If
                                 End Function
            })

            .Add(New ColumnDefinition With {
                .Name = "Result File",
                .Unit = "",
                .Alignment = ColumnAlignment.Left,
                .ValueDelegate = Function(m As ModelFit, n As String, u As String) _
                As ParameterResult
                                     ' Shows the result file's base name, so run1.blr gives run1;
                                     ' an empty or missing name counts as not available.
                                     Dim resultFile As String = Path.GetFileNameWithoutExtension(m.BlrName)
                                     If Not String.IsNullOrEmpty(resultFile) Then
                                         Return New ParameterResult(resultFile)
                                     Else
                                         Return New ParameterResult(ParameterResultStatus.ParameterNotAvailable)
                                     End If
                                 End Function
            })

            .Add(New ColumnDefinition With {
                .Name = "Item",
                .Unit = "",
                .Alignment = ColumnAlignment.Left,
                .ValueDelegate = Function(m As ModelFit, n As String, u As String) New ParameterResult(m.Item)
            })
            ' Temperature is converted to Double so it is carried as a numeric value.
            .Add(New ColumnDefinition With {
                .Name = "Temp",
                .Unit = "°C",
                .Alignment = ColumnAlignment.Right,
                .ValueDelegate = Function(m As ModelFit, n As String, u As String) _
                New ParameterResult(CDbl(m.Temperature))
            })
        End With

        'Mark all predefined columns.
        For Each col As ColumnDefinition In cols
            ' CreateUpdatedColumns keeps predefined columns even when no fit produces their
            ' parameter.
            col.Predefined = True
        Next

        Return New ColumnDefinitionList(cols, predefinedType)
    End Function

    ''' <summary>
    ''' The comparison is ordinal, so names that differ only in letter case count as distinct; a
    ''' Nothing item is rejected with the same exception as a duplicate.
    ''' </summary>
    Private Sub CheckUniqueness(item As ColumnDefinition)
        If item Is Nothing OrElse Me.Any(Function(c As ColumnDefinition) _
                           String.Equals(c.NameAndUnit, item.NameAndUnit, StringComparison.Ordinal)) Then _
               Throw New InvalidOperationException("Item is not unique.")
    End Sub

    Private Shared Function ConvertModeToType(ByVal mode As EnumsAndHelp.KineticsAffinityMode) As PredefinedColumnsType
        ' Only the two screen modes have a column set; any other mode throws.
        Select Case mode
            Case EnumsAndHelp.KineticsAffinityMode.KineticScreen
                Return PredefinedColumnsType.Kinetics
            Case EnumsAndHelp.KineticsAffinityMode.AffinityScreen
                Return PredefinedColumnsType.Affinity
            Case Else
                Throw New InvalidOperationException
        End Select
    End Function

    Private Shared Function CreateTemplateFileName(predefinedType As PredefinedColumnsType) As String
        ' Affinity gives ColumnsAffinity.xml inside the templates special folder; the name comes
        ' from the enum member's name, so a template is found only under that exact member name.
        Return Path.Combine(EvaluationManager.GetSpecialFolder(EvaluationManager.SpecialFolder.Templates),
                            String.Format(_TEMPLATE_FILE_FORMAT,
                                          predefinedType.ToString()))
    End Function

    ''' <summary>
    ''' If the template file can be found, creates a new column definition list and updates it with annotation and
    ''' Rmax columns.
    ''' </summary>
    ''' <param name="predefinedType">The pre-defined column type.</param>
    ''' <param name="modelFits">A collection of ModelFits.</param>
    ''' <param name="annotationNames">Names of annotations in the current view.</param>
    ''' <returns>A column definition list or nothing if the file cannot be found.</returns>
    ''' <remarks>"Rmax" columns are parameter value columns for Rmax not handled by the template columns.
    ''' This allows potentially repeated Rmax columns to be added based on the current data set.</remarks>
    Private Shared Function OpenTemplateColumns(predefinedType As PredefinedColumnsType,
                                                modelFits As ICollection(Of ModelFit),
                                                annotationNames As IEnumerable(Of String)
                                                ) As ColumnDefinitionList
        Dim templateFile As String = CreateTemplateFileName(predefinedType)
        ' A missing file is the only case that returns Nothing; CreateTemplateColumns then builds
        ' factory columns instead.
        If Not File.Exists(templateFile) Then
            Return Nothing
        End If

        Dim section As XmlSection
        ' Read as UTF-8 to match SaveTemplateColumns, and the whole text is parsed into one
        ' section.
        Using reader As New StreamReader(templateFile, Encoding.UTF8)
            section = New XmlSection(reader.ReadToEnd())
        End Using

        ' Only annotation and Rmax columns are refreshed here; all other columns stay exactly as
        ' saved.
        Dim templateColumns As New ColumnDefinitionList(section, predefinedType)

        templateColumns.UpdateAnnotationColumns(annotationNames)
        templateColumns.UpdateRmaxColumns(modelFits)

        Return templateColumns
    End Function

    ''' <summary>
    ''' Replaces every column whose name starts with Rmax with columns built from the current fits,
    ''' placed where the first visible Rmax column was. If there is no visible Rmax column, the list
    ''' is left untouched, so hiding Rmax turns this update off.
    ''' </summary>
    Private Sub UpdateRmaxColumns(modelFits As ICollection(Of ModelFit))
        Dim pos As Integer = -1

        For i As Integer = 0 To Me.Count - 1
            If Me.Item(i).Name.StartsWith("Rmax") AndAlso
               Me.Item(i).Visible Then
                pos = i
                Exit For
            End If
        Next

        If pos < 0 Then
            Return
        End If

        ' Removes all Rmax columns, hidden ones included, working backward. pos moves left for
        ' each removal before it, so it keeps pointing at the same slot. Example: hidden Rmax at
        ' 2, X at 3, visible Rmax at 4; pos starts at 4, stays 4 after removing index 4, and
        ' becomes 3 after removing index 2, the slot right after X.
        For i As Integer = Me.Count - 1 To 0 Step -1
            If Me.Item(i).Name.StartsWith("Rmax") Then
                Me.RemoveAt(i)
                If i < pos Then pos -= 1
            End If
        Next

        ' Distinct Rmax-prefixed parameter names across all fits, ordered by length and then by
        ' name, so Rmax, Rmax1, Rmax2, Rmax10 stay in numeric order instead of Rmax10 sorting
        ' before Rmax2.
        Dim rmaxList As List(Of String) = (From m In modelFits
                                           Where m.ModelBase IsNot Nothing
                                           From t As TemplateParameterItem In m.ModelBase.ParametersTemplate
                                           Where t.Name.StartsWith("Rmax")
                                           Select name = t.Name
                                           Order By name.Length, name
                                           Distinct).ToList()
        ' The plain Rmax column may give way to one column per curve. For each fit with an Rmax
        ' parameter, a unique one sets hasUniqueParameter, while a non-unique one in an affinity
        ' model with two or more subsets raises maxCurves to its subset count.
        Dim maxCurves As Integer = 0
        If rmaxList.Contains("Rmax") Then
            Dim hasUniqueParameter As Boolean = False
            For Each m As ModelFit In modelFits
                If m.ModelBase Is Nothing Then Continue For
                Dim templateParameters As TemplateParameterListItem = m.ModelBase.ParametersTemplate
                Dim rmaxParam As TemplateParameterItem = templateParameters.FirstOrDefault(Function(p As TemplateParameterItem) p.Name = "Rmax")
                If rmaxParam IsNot Nothing Then
                    If m.ModelBase.IsParameterUnique(rmaxParam) Then
                        hasUniqueParameter = True
                    ElseIf m.CurveSet.NoSubsets >= 2 AndAlso TypeOf m.ModelBase Is ModelAffinity Then
                        maxCurves = System.Math.Max(m.CurveSet.NoSubsets, maxCurves)
                    End If
                End If
            Next
            ' The plain Rmax column is dropped only when some fit needs curve columns and no fit
            ' has a unique Rmax. Example: two affinity fits with non-unique Rmax and 3 and 2
            ' subsets give maxCurves 3, so Rmax is removed and curve columns 1 to 3 are added.
            If maxCurves > 0 AndAlso Not hasUniqueParameter Then
                rmaxList.Remove("Rmax")
            End If
        End If
        ' Named Rmax columns go in first at pos, in rmaxList order, each visible and in RU;
        ' InsertItem is called directly and still checks uniqueness.
        For i As Integer = 0 To rmaxList.Count - 1
            Dim dc As ColumnDefinition = ColumnDefinition.CreateParameterValueColumn(rmaxList(i), "RU")
            dc.Visible = True
            InsertItem(pos, dc)
            pos += 1
        Next

        ' Curve columns numbered 1 to maxCurves follow the named ones; when maxCurves is 0, none
        ' are added.
        For i As Integer = 1 To maxCurves
            Dim dc As ColumnDefinition = ColumnDefinition.CreateRmaxCurveColumn(i)
            dc.Visible = True
            InsertItem(pos, dc)
            pos += 1
        Next
    End Sub

#End Region

End Class
