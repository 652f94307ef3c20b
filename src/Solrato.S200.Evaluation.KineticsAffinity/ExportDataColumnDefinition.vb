Imports System.Globalization
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.XmlManagement

''' <summary>
''' Reppresent a column definition for the export data dialog.
''' </summary>
''' <remarks></remarks>
Public Class ExportDataColumnDefinition
    Implements ICloneable
#Region "Constants"
    Private Const _COLUMN_TYPE_NODE As String = "columnType"
    Private Const _PREDEFINED_NODE As String = "predefined"
    Private Const _VISIBLE_NODE As String = "visible"
    Private Const _SELECTED_NODE As String = "selected"
    Private Const _NAME_NODE As String = "name"
    Private Const _ASSIGNED_INTERNAL_NAME_NODE As String = "assignedInternalName"
    Private Const _ASSIGNED_INTERNAL_UNIT_NODE As String = "assignedInternalUnit"
    Private Const _UNIT_NODE As String = "unit"
    Private Const _ALIGNMENT_NODE As String = "alignment"
    Private Const _CELL_TYPE_NODE As String = "cellType"
#End Region ' Constants

#Region "Private Members"

    ' The assigned internal name of the column (used to access the kinetics model results).
    Private _assignedInternalName As String = Nothing

    ' The assigned internal unit of the column (used to access the kinetics model results).
    Private _assignedInternalUnit As String = Nothing

#End Region ' Private Members

#Region "Properties"

    ''' <summary>
    ''' Gets or sets the column type.
    ''' </summary>
    ''' <value>The <see cref="ColumnType"></see></value>
    Public Property ColumnType As ColumnType = ColumnType.General

    ''' <summary>
    ''' Gets or sets a value whether the column is one of the predefined columns.
    ''' </summary>
    ''' <value>
    ''' true if the column is predefined otherwise false
    ''' </value>
    Public Property Predefined As Boolean = False

    ''' <summary>
    ''' Gets or sets a value whether the column should be exported by default.
    ''' </summary>
    ''' <value>
    ''' true if the column should be exported by default otherwise false
    ''' </value>
    Public Property Visible As Boolean = False

    ''' <summary>
    ''' Gets or sets a value whether the column is selected.
    ''' </summary>
    ''' <value>
    ''' true if the column is selected otherwise false
    ''' </value>
    Public Property Selected As Boolean

    ''' <summary>
    ''' Gets the column name.
    ''' </summary>
    ''' <value>The column name.</value>
    Public Property Name As String

    ''' <summary>
    ''' Gets or sets the internal name of the column (used to access the kinetics model results).
    ''' </summary>
    ''' <value>The assigned internal name of the column or the column name if no internal name is assigned.</value>
    Public Property InternalName As String
        Get
            ' An empty assigned name counts as unassigned. Setting "" or Nothing restores the
            ' fallback, e.g. Name "ka" with nothing assigned gives "ka".
            If Not String.IsNullOrEmpty(_assignedInternalName) Then
                Return _assignedInternalName
            Else
                Return Name
            End If
        End Get
        Set(value As String)
            _assignedInternalName = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the internal unit of the column (used to access the kinetics model results).
    ''' </summary>
    ''' <value>The assigned internal unit of the column or the column unit if no internal unit is assigned.</value>
    Public Property InternalUnit As String
        Get
            ' As with InternalName, an empty assigned unit falls back to Unit.
            If Not String.IsNullOrEmpty(_assignedInternalUnit) Then
                Return _assignedInternalUnit
            Else
                Return Unit
            End If
        End Get
        Set(value As String)
            _assignedInternalUnit = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the column unit.
    ''' </summary>
    ''' <value>The column unit.</value>
    Public Property Unit As String

    ''' <summary>
    ''' Gets or sets the cell text alignment in the export grid.
    ''' </summary>
    ''' <value>The cell text alignment.</value>
    Public Property Alignment As ColumnAlignment

    ''' <summary>
    ''' Gets or sets the cell text of the export grid.
    ''' </summary>
    ''' <value>The column cell type.</value>
    Public Property CellType As ColumnCellType = ColumnCellType.Static

    ''' <summary>
    ''' Gets or sets the value delegate.
    ''' </summary>
    ''' <value>The value delegate.</value>
    Public Property ValueDelegate As ValueDelegate

    ''' <summary>
    ''' Gets or sets the formatter delegate.
    ''' </summary>
    ''' <value>The formatter delegate.</value>
    Public Property FormatterDelegate As FormatterDelegate

    ''' <summary>
    ''' Gets the name of the column and if there is a unit, the unit in parentheses.
    ''' </summary>
    ''' <value>The name of the column and the unit.</value>
    Public ReadOnly Property NameAndUnit() As String
        Get
            ' Name "KD" with Unit "M" gives "KD (M)". An empty or Nothing unit gives just
            ' "KD". This string is the column identity for Equals, GetHashCode, ToString and
            ' the predefined lookup.
            Return Name & If(Not String.IsNullOrEmpty(Unit), " (" & Unit & ")", "")
        End Get
    End Property

    ''' <summary>
    ''' Gets a value indicating whether there is a formatter delegate defined.
    ''' </summary>
    ''' <value>
    ''' true if there is a formatter defined otherwise false.
    ''' </value>
    Public ReadOnly Property HasFormatter() As Boolean
        Get
            Return FormatterDelegate IsNot Nothing
        End Get
    End Property

#End Region ' Properties

#Region "Constructor"

    ' Create a new instance of the <see cref="ExportDataColumnDefinition"></see> class.
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Creates a new instance of the <see cref="ExportDataColumnDefinition"></see> class from a xml section.
    ''' </summary>
    ''' <param name="section">The xml section with the column information.</param>
    ''' <param name="predefinedColumns">The predefined columns.</param>
    Public Sub New(section As XmlManagement.XmlSection, predefinedColumns As ExportDataColumnDefinitionList)
        ' Both arguments are required, even though predefinedColumns is only read for
        ' predefined columns.
        If section Is Nothing Then Throw New ArgumentNullException("section")
        If predefinedColumns Is Nothing Then Throw New ArgumentNullException("predefinedColumns")

        ' Enum.Parse is case-sensitive and throws ArgumentException when the text names no
        ' member. Save writes ToString of the member, so renaming an enum member makes
        ' existing settings unreadable.
        ColumnType = DirectCast(System.Enum.Parse(GetType(ColumnType), section.GetString(_COLUMN_TYPE_NODE)), ColumnType)
        Predefined = section.GetBoolean(_PREDEFINED_NODE)
        Visible = section.GetBoolean(_VISIBLE_NODE)
        Selected = section.GetBoolean(_SELECTED_NODE)
        Name = section.GetString(_NAME_NODE)
        ' Sections without this node load with no assigned name, so InternalName falls back to
        ' Name.
        If section.ContainsSetting(_ASSIGNED_INTERNAL_NAME_NODE) Then  'Check for new Parameters
            _assignedInternalName = section.GetString(_ASSIGNED_INTERNAL_NAME_NODE)
        Else
            _assignedInternalName = Nothing
        End If
        ' As with the name, an absent node leaves InternalUnit falling back to Unit.
        If section.ContainsSetting(_ASSIGNED_INTERNAL_UNIT_NODE) Then
            _assignedInternalUnit = section.GetString(_ASSIGNED_INTERNAL_UNIT_NODE)
        Else
            _assignedInternalUnit = Nothing
        End If
        Unit = section.GetString(_UNIT_NODE)
        Alignment = DirectCast(System.Enum.Parse(GetType(ColumnAlignment), section.GetString(_ALIGNMENT_NODE)), ColumnAlignment)
        CellType = DirectCast(System.Enum.Parse(GetType(ColumnCellType), section.GetString(_CELL_TYPE_NODE)), ColumnCellType)

        ' Predefined columns take their delegates from the predefined column with the same
        ' NameAndUnit, so the saved name and unit must match that column's text exactly.
        ' Changing either in the predefined list breaks loading of existing settings.
        If Predefined Then
            Dim predefinedColumn = predefinedColumns.GetColumn(NameAndUnit)
            ValueDelegate = predefinedColumn.ValueDelegate
            FormatterDelegate = predefinedColumn.FormatterDelegate
        Else
            ' Delegates are never saved, so other columns rebuild them from ColumnType.
            ' General has no case here and always throws, so only the listed types can be
            ' loaded as non-predefined columns.
            Select Case ColumnType
                Case ColumnType.ParameterValue
                    AssignParameterValueColumnDelegates(Me)
                Case ColumnType.ParameterStandardError
                    AssignParameterStandardErrorColumnDelegates(Me)
                Case ColumnType.ParameterTValue
                    AssignParameterTValueColumnDelegates(Me)
                Case ColumnType.Annotation
                    AssignAnnotationCommentColumnDelegates(Me)
                Case ColumnType.RmaxCurve
                    AssignRmaxCurveColumnDelegates(Me)
                Case Else
                    Throw New InvalidOperationException("Invalid column type.")
            End Select
        End If

    End Sub

#End Region ' Constructor

#Region "Public Methods"

    ''' <summary>
    ''' Saves the column to the specified xml section.
    ''' </summary>
    ''' <param name="section">The section to save the column to.</param>
    ''' <exception cref="ArgumentNullException"></exception>
    Public Sub Save(section As XmlSection)
        ' Nodes are written in the order the loading constructor reads them. The assigned
        ' internal name and unit nodes may be absent.
        If section Is Nothing Then Throw New ArgumentNullException("section")

        section.AddChildNode(_COLUMN_TYPE_NODE, ColumnType.ToString, XmlSectionValueNodeType.String)
        section.AddChildNode(_PREDEFINED_NODE, Predefined)
        section.AddChildNode(_VISIBLE_NODE, Visible)
        section.AddChildNode(_SELECTED_NODE, Selected)
        section.AddChildNode(_NAME_NODE, Name, XmlSectionValueNodeType.String)
        ' Only non-empty assigned values are written. A missing node loads back as Nothing, so
        ' a column that used the fallback still uses it after a save and load.
        If Not String.IsNullOrEmpty(_assignedInternalName) Then
            ' Only save assigned internal parameter if any.
            section.AddChildNode(_ASSIGNED_INTERNAL_NAME_NODE, _assignedInternalName, XmlSectionValueNodeType.String)
        End If
        If Not String.IsNullOrEmpty(_assignedInternalUnit) Then
            ' Only save assigned internal parameter unit if any.
            section.AddChildNode(_ASSIGNED_INTERNAL_UNIT_NODE, _assignedInternalUnit, XmlSectionValueNodeType.String)
        End If
        section.AddChildNode(_UNIT_NODE, Unit, XmlSectionValueNodeType.String)
        section.AddChildNode(_ALIGNMENT_NODE, Alignment.ToString(), XmlSectionValueNodeType.String)
        section.AddChildNode(_CELL_TYPE_NODE, CellType.ToString(), XmlSectionValueNodeType.String)
    End Sub

    ''' <summary>
    ''' Gets the value of this column from the specified model fit.
    ''' </summary>
    ''' <param name="modelFit">The model fit.</param>
    ''' <returns>
    ''' The value of the column.
    ''' </returns>
    Public Function GetValue(modelFit As ModelFit) As ParameterResult
        ' ValueDelegate must already be set. A column from the parameterless constructor has
        ' none until a factory or the loading constructor assigns one.
        Return ValueDelegate.Invoke(modelFit, InternalName, InternalUnit)
    End Function

    ''' <summary>
    ''' Gets the formatted value. or the column.
    ''' </summary>
    ''' <param name="result">The parameter result.</param>
    ''' <returns>
    ''' The formatted column value.
    ''' </returns>
    ''' <exception cref="InvalidOperationException"></exception>
    Public Function GetFormattedValue(result As ParameterResult) As String
        ' Throws rather than returning text; HasFormatter tells callers whether this call is
        ' allowed.
        If FormatterDelegate Is Nothing Then
            Throw New InvalidOperationException("No formatter defined.")
        Else
            Return FormatterDelegate.Invoke(result)
        End If
    End Function

#Region "ICloneable interface methods"

    ''' <summary>
    ''' Returns the copy as Object so the ICloneable implementation can go through it while the
    ''' public Clone stays strongly typed.
    ''' </summary>
    Public Function CloneMe() As Object
        Return Clone()
    End Function

    Private Function ICloneableClone() As Object Implements ICloneable.Clone
        Return CloneMe()
    End Function

    ''' <summary>
    ''' Creates a copy of this instance.
    ''' </summary>
    ''' <returns>
    ''' The copied instance.
    ''' </returns>
    Public Function Clone() As ExportDataColumnDefinition
        ' The copy shares the same delegate objects and strings. All fields are strings,
        ' enums, booleans or delegates, so setting a property on the copy leaves the original
        ' unchanged.
        Return DirectCast(MemberwiseClone(), ExportDataColumnDefinition)
    End Function

#End Region ' ICloneable interface methods

#End Region ' Public Methods

#Region "Static Methods"

    ''' <summary>
    ''' Creates a new parameter value column.
    ''' </summary>
    ''' <param name="name">The column name.</param>
    ''' <param name="unit">The internal unit</param>
    ''' <param name="commonParam">Indicates if the parameter is common to the whole table.</param>
    ''' <returns>
    ''' The parameter value column.
    ''' </returns>
    Public Shared Function CreateParameterValueColumn(name As String, unit As String, Optional commonParam As Boolean = False) As ExportDataColumnDefinition
        Dim column As New ExportDataColumnDefinition
        column.ColumnType = ColumnType.ParameterValue
        column.Name = name
        ' The internal name is assigned explicitly, so Save writes it. Result lookup keeps
        ' using this name even if Name is changed later.
        column.InternalName = name
        column.Unit = unit
        column.Alignment = ColumnAlignment.Right
        AssignParameterValueColumnDelegates(column)
        Return column
    End Function

    ''' <summary>
    ''' Creates a new parameter standard error column.
    ''' </summary>
    ''' <param name="internalName">The internal parameter name.</param>
    ''' <returns>
    ''' The parameter standard error column.
    ''' </returns>
    Public Shared Function CreateParameterStandardErrorColumn(internalName As String, unit As String) As ExportDataColumnDefinition
        Dim column As New ExportDataColumnDefinition
        column.ColumnType = ColumnType.ParameterStandardError
        ' internalName "ka" gives the display name "SE(ka)", while InternalName stays "ka" for
        ' the result lookup.
        column.Name = String.Format(CultureInfo.InvariantCulture.NumberFormat, "SE({0})", internalName)
        column.InternalName = internalName
        column.Unit = unit
        column.Alignment = ColumnAlignment.Right
        AssignParameterStandardErrorColumnDelegates(column)
        Return column
    End Function

    ''' <summary>
    ''' Creates a new parameter t value column.
    ''' </summary>
    ''' <param name="internalName">The internal parameter name.</param>
    ''' <param name="internalUnit">The internal unit name, should be equal to unit
    ''' </param>
    ''' <returns>
    ''' The parameter t value column.
    ''' </returns>
    Public Shared Function CreateParameterTValueColumn(internalName As String, internalUnit As String) As ExportDataColumnDefinition
        Dim column As New ExportDataColumnDefinition
        column.ColumnType = ColumnType.ParameterTValue
        ' internalName "ka" gives the display name "T(ka)".
        column.Name = String.Format(CultureInfo.InvariantCulture.NumberFormat, "T({0})", internalName)
        column.InternalName = internalName
        column.InternalUnit = internalName
        column.Unit = internalUnit
        column.Alignment = ColumnAlignment.Right
        AssignParameterTValueColumnDelegates(column)
        Return column
    End Function

    ''' <summary>
    ''' Creates a new annotation column.
    ''' </summary>
    ''' <param name="annotationName">Name of the annotation.</param>
    ''' <returns>
    ''' The annotation column.
    ''' </returns>
    Public Shared Function CreateAnnotationColumn(annotationName As String) As ExportDataColumnDefinition
        Dim column As New ExportDataColumnDefinition
        column.ColumnType = ColumnType.Annotation
        ' annotationName "Buffer" gives the display name "Annot:Buffer", while InternalName
        ' stays "Buffer" for the lookup.
        column.Name = String.Format(CultureInfo.InvariantCulture.NumberFormat, "Annot:{0}", annotationName)
        column.InternalName = annotationName
        column.InternalUnit = annotationName
        column.Alignment = ColumnAlignment.Left
        AssignAnnotationCommentColumnDelegates(column)
        Return column
    End Function

    ''' <summary>
    ''' Creates a new RMax value column.
    ''' </summary>
    ''' <param name="curveNumber">The curve number.</param>
    ''' <returns>
    ''' The column definition.
    ''' </returns>
    Public Shared Function CreateRmaxCurveColumn(curveNumber As Integer) As ExportDataColumnDefinition
        ' Curve 3 gives "Rmax, curve 3" with unit "RU", so NameAndUnit is "Rmax, curve 3
        ' (RU)". No internal name or unit is assigned, so the value lookup uses "Rmax, curve
        ' 3" and "RU".
        Dim column As New ExportDataColumnDefinition With {.ColumnType = ColumnType.RmaxCurve, .Name = "Rmax, curve " & curveNumber.ToString(System.Globalization.CultureInfo.InvariantCulture), .Unit = "RU", .Alignment = ColumnAlignment.Right}
        AssignRmaxCurveColumnDelegates(column)
        Return column
    End Function

#End Region ' Static Methods

#Region "Overrides"

    ' Determines whether the specified object is equal to the current instance and returns true if the object represents the same column.
    '
    ' <param name="obj">The object to compare.</param>
    ' <returns>True if the specified object is the same column otherwise false.</returns>
    Public Overrides Function Equals(obj As Object) As Boolean
        Dim col As ExportDataColumnDefinition = TryCast(obj, ExportDataColumnDefinition)
        ' Only NameAndUnit is compared, ordinally. Two columns with different types, flags or
        ' delegates are equal when their name and unit text match.
        Return col IsNot Nothing AndAlso String.Equals(NameAndUnit, col.NameAndUnit, StringComparison.Ordinal)
    End Function

    ' Serves as the default hash function.
    '
    ' <returns>A hash code for the current <see cref="ExportDataColumnDefinition"></see> instance.</returns>
    Public Overrides Function GetHashCode() As Integer
        ' Uses the same string as Equals so equal columns hash alike. NameAndUnit is never
        ' Nothing because & turns Nothing into an empty string.
        Return NameAndUnit.GetHashCode()
    End Function

    ' Gets the column name and unit.
    '
    ' <returns>The name of the column and the unit.</returns>
    Public Overrides Function ToString() As String
        Return NameAndUnit
    End Function

#End Region ' Overrides

#Region "Helper Methods"

    ' Assigns the parameter value column delegates.
    '
    ' <param name="column">The column.</param>
    Private Shared Sub AssignParameterValueColumnDelegates(column As ExportDataColumnDefinition)
        column.ValueDelegate = Function(m, n, u) m.ParameterValue(n, u)
        ' Results in Fitted format are shown in exponential format in value columns. Every
        ' other format is passed through unchanged.
        column.FormatterDelegate = Function(r) Util.ParamValueString(If(r.Format = EnumsAndHelp.PrmFormat.Fitted, EnumsAndHelp.PrmFormat.Exponential, r.Format), r)
    End Sub

    ' Assigns the parameter standard error column delegates.
    '
    ' <param name="column">The column.</param>
    Private Shared Sub AssignParameterStandardErrorColumnDelegates(column As ExportDataColumnDefinition)
        column.ValueDelegate = Function(m, n, u) m.ParameterStandardError(n, u)
        ' Standard errors keep the result's own format, with no mapping of Fitted.
        column.FormatterDelegate = Function(r) Util.ParamValueString(r.Format, r)
    End Sub

    ' Assigns the t value column delegates.
    '
    ' <param name="column">The column.</param>
    Private Shared Sub AssignParameterTValueColumnDelegates(column As ExportDataColumnDefinition)
        ' The unit argument is ignored here; the t value is looked up by name only.
        column.ValueDelegate = Function(m, n, u) m.ParameterTValue(n)
        column.FormatterDelegate = Function(r) Util.ParamValueString(r.Format, r)
    End Sub

    ' Assigns the annotation comment column delegates.
    '
    ' <param name="column">The column.</param>
    Private Shared Sub AssignAnnotationCommentColumnDelegates(column As ExportDataColumnDefinition)
        ' Annotations are read by name only and shown as their raw text, with no numeric
        ' formatting.
        column.ValueDelegate = Function(m, n, u) m.AnnotationCommentValue(n)
        column.FormatterDelegate = Function(r) r.Text
    End Sub

    ' Assigns the rmax curve column delegates.
    '
    ' <param name="column">The column.</param>
    Private Shared Sub AssignRmaxCurveColumnDelegates(column As ExportDataColumnDefinition)
        ' Rmax columns read and format exactly like parameter value columns. The separate
        ' ColumnType is what routes a loaded Rmax column to this method.
        AssignParameterValueColumnDelegates(column)
    End Sub

#End Region ' Helper Methods

End Class
