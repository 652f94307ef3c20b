' ColumnDefinition describes one column of a result table built from ModelFit objects. It holds
' the display name and unit, the flags, the alignment, the cell type, and two delegates: one
' fetches a ParameterResult from a fit, the other turns that result into text. Columns come either
' from the shared Create factories or from an XmlSection written earlier by Save. Save stores no
' delegates, so on load they are copied from a predefined column matched by NameAndUnit or rebuilt
' from the column type. GetValue queries the fit with InternalName and InternalUnit, while Equals,
' GetHashCode and ToString all go by NameAndUnit.
Imports System.Globalization
Imports Solrato.XmlManagement

Public Class ColumnDefinition
    Implements ICloneable

#Region " Private constants "
    ''' <summary>
    ''' Node names shared by Save and the XmlSection constructor; changing one makes sections saved
    ''' before unreadable by the other side.
    ''' </summary>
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
#End Region

#Region " Private members "
    'In some exceptional cases we need to assign a general internal name to a user defined name.
    'For example for table export.
    Private _assignedInternalName As String = Nothing
    'In case of a user defined parameter also the unit can change (e.g. Ka ((RU*ul)/ug)
    Private _assignedInternalUnit As String = Nothing
    Private _ColumnType As ColumnType
    Private _Predefined As Boolean
    Private _Visible As Boolean
    Private _Selected As Boolean
    Private _Name As String
    Private _Unit As String
    Private _Alignment As ColumnAlignment
    Private _CellType As ColumnCellType
    ''' <summary>
    ''' Fetches a cell value from a ModelFit given the internal name and unit; set by an Assign
    ''' helper or copied from a predefined column, never persisted.
    ''' </summary>
    Private _ValueDelegate As ValueDelegate
    ''' <summary>
    ''' Converts a ParameterResult to display text; may be Nothing, which HasFormatter reports and
    ''' GetFormattedValue rejects.
    ''' </summary>
    Private _FormatterDelegate As FormatterDelegate
#End Region

#Region " Public properties "
    Public Property ColumnType() As ColumnType
        Get
            Return _ColumnType
        End Get
        Set(ByVal value As ColumnType)
            _ColumnType = value
        End Set
    End Property

    Public Property Predefined() As Boolean
        Get
            Return _Predefined
        End Get
        Set(ByVal value As Boolean)
            _Predefined = value
        End Set
    End Property

    Public Property Visible() As Boolean
        Get
            Return _Visible
        End Get
        Set(ByVal value As Boolean)
            _Visible = value
        End Set
    End Property

    Public Property Selected() As Boolean
        Get
            Return _Selected
        End Get
        Set(ByVal value As Boolean)
            _Selected = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the assigned override only when it is non-empty, otherwise Name, so setting Nothing
    ''' or an empty string restores the fallback. For a column from
    ''' CreateParameterStandardErrorColumn("ka", …), Name is "SE(ka)" but this returns "ka", which
    ''' is what the fit is queried with.
    ''' </summary>
    Public Property InternalName() As String
        Get
            If Not String.IsNullOrEmpty(Me._assignedInternalName) Then
                Return Me._assignedInternalName
            Else
                Return Me.Name
            End If
        End Get
        Set(ByVal value As String)
            Me._assignedInternalName = value
        End Set
    End Property

    ''' <summary>
    ''' Same fallback as InternalName, against Unit; annotation columns set it to the annotation
    ''' name, which their value delegate does not use.
    ''' </summary>
    Public Property InternalUnit() As String
        Get
            If Not String.IsNullOrEmpty(_assignedInternalUnit) Then
                Return Me._assignedInternalUnit
            Else
                Return Me.Unit
            End If
        End Get
        Set(ByVal value As String)
            Me._assignedInternalUnit = value
        End Set
    End Property

    Public Property Unit() As String
        Get
            Return _Unit
        End Get
        Set(ByVal value As String)
            _Unit = value
        End Set
    End Property

    Public Property Alignment() As ColumnAlignment
        Get
            Return _Alignment
        End Get
        Set(ByVal value As ColumnAlignment)
            _Alignment = value
        End Set
    End Property

    Public Property CellType() As ColumnCellType
        Get
            Return _CellType
        End Get
        Set(ByVal value As ColumnCellType)
            _CellType = value
        End Set
    End Property

    Public Property ValueDelegate() As ValueDelegate
        Get
            Return _ValueDelegate
        End Get
        Set(ByVal value As ValueDelegate)
            _ValueDelegate = value
        End Set
    End Property

    Public Property FormatterDelegate() As FormatterDelegate
        Get
            Return _FormatterDelegate
        End Get
        Set(ByVal value As FormatterDelegate)
            _FormatterDelegate = value
        End Set
    End Property

    ''' <summary>
    ''' Example: Name "ka" and Unit "1/s" give "ka (1/s)"; an empty or Nothing unit gives just "ka".
    ''' This string is the column's identity for equality, hashing and the predefined-column lookup.
    ''' </summary>
    Public ReadOnly Property NameAndUnit() As String
        Get
            Return Me.Name + If(Not String.IsNullOrEmpty(Me.Unit), " (" + Me.Unit + ")", "")
        End Get
    End Property

    Public ReadOnly Property HasFormatter() As Boolean
        Get
            Return Me.FormatterDelegate IsNot Nothing
        End Get
    End Property
#End Region

#Region " Constructor "
    ''' <summary>
    ''' Leaves both delegates unset; the factories assign them after filling in the other fields.
    ''' </summary>
    Public Sub New()
        Me.ColumnType = ColumnType.General
        Me.Predefined = False
        Me.Visible = False
        Me.CellType = ColumnCellType.Static
    End Sub

    ''' <summary>
    ''' Rebuilds a column written by Save. The enum nodes are parsed by name with Enum.Parse, so a
    ''' name that is not a member of the enum throws ArgumentException.
    ''' </summary>
    Public Sub New(ByVal section As XmlSection, ByVal predefinedColumns As ColumnDefinitionList)
        Me.ColumnType = ColumnType.General
        Me.Predefined = False
        Me.Visible = False
        Me.CellType = ColumnCellType.Static

        If section Is Nothing Then
            Throw New ArgumentNullException("section")
        End If

        If predefinedColumns Is Nothing Then
            Throw New ArgumentNullException("predefinedColumns")
        End If

        Me.ColumnType = CType([Enum].Parse(GetType(ColumnType), section.GetString(_COLUMN_TYPE_NODE)), ColumnType)
        Me.Predefined = section.GetBoolean(_PREDEFINED_NODE)
        Me.Visible = section.GetBoolean(_VISIBLE_NODE)
        Me.Selected = section.GetBoolean(_SELECTED_NODE)
        Me.Name = section.GetString(_NAME_NODE)
        ' The override nodes are optional because Save writes them only when non-empty; when
        ' absent, InternalName and InternalUnit fall back to Name and Unit.
        If section.ContainsSetting(_ASSIGNED_INTERNAL_NAME_NODE) Then
            Me._assignedInternalName = section.GetString(_ASSIGNED_INTERNAL_NAME_NODE)
        Else
            Me._assignedInternalName = Nothing
        End If
        If section.ContainsSetting(_ASSIGNED_INTERNAL_UNIT_NODE) Then
            Me._assignedInternalUnit = section.GetString(_ASSIGNED_INTERNAL_UNIT_NODE)
        Else
            Me._assignedInternalUnit = Nothing
        End If
        Me.Unit = section.GetString(_UNIT_NODE)
        Me.Alignment = CType([Enum].Parse(GetType(ColumnAlignment), section.GetString(_ALIGNMENT_NODE)), ColumnAlignment)
        Me.CellType = CType([Enum].Parse(GetType(ColumnCellType), section.GetString(_CELL_TYPE_NODE)), ColumnCellType)
        'Get predefined column delegates, else assign delegates
        If Me.Predefined Then
            ' The lookup key is built from Name and Unit, so this must run after both have been
            ' read above.
            Dim predefinedColumn As ColumnDefinition = predefinedColumns.GetColumn(Me.NameAndUnit)
            Me.ValueDelegate = predefinedColumn.ValueDelegate
            Me.FormatterDelegate = predefinedColumn.FormatterDelegate
        Else
            ' Non-predefined columns get delegates from their type; ColumnType.General has no case
            ' here and falls into Case Else, so such a column cannot be loaded unless it is
            ' predefined.
            Select Case Me.ColumnType
                Case ColumnType.ParameterValue : AssignParameterValueColumnDelegates(Me)
                Case ColumnType.ParameterStandardError : AssignParameterStandardErrorColumnDelegates(Me)
                Case ColumnType.ParameterTValue : AssignParameterTValueColumnDelegates(Me)
                Case ColumnType.Annotation : AssignAnnotationCommentColumnDelegates(Me)
                Case ColumnType.RmaxCurve : AssignRmaxCurveColumnDelegates(Me)
                Case ColumnType.ReportParameterValue : AssignReportParameterValueColumnDelegates(Me)
                Case Else : Throw New InvalidOperationException("Invalid column type.")
            End Select
        End If
    End Sub
#End Region

#Region " Public methods "
    ''' <summary>
    ''' Writes the nodes the XML constructor reads back; the delegates are not stored and are
    ''' restored at load time from ColumnType or from the predefined list.
    ''' </summary>
    Public Sub Save(ByVal section As XmlSection)
        If section Is Nothing Then
            Throw New ArgumentNullException("section")
        End If

        section.AddChildNode(_COLUMN_TYPE_NODE, Me.ColumnType.ToString(), XmlSectionValueNodeType.Node)
        section.AddChildNode(_PREDEFINED_NODE, Me.Predefined)
        section.AddChildNode(_VISIBLE_NODE, Me.Visible)
        section.AddChildNode(_SELECTED_NODE, Me.Selected)
        section.AddChildNode(_NAME_NODE, Me.Name, XmlSectionValueNodeType.Node)
        ' Empty overrides are skipped, which matches the ContainsSetting checks on load and keeps
        ' the fallback behaviour after a round trip.
        If Not String.IsNullOrEmpty(Me._assignedInternalName) Then
            section.AddChildNode(_ASSIGNED_INTERNAL_NAME_NODE, Me._assignedInternalName, XmlSectionValueNodeType.Node)
        End If
        If Not String.IsNullOrEmpty(Me._assignedInternalUnit) Then
            section.AddChildNode(_ASSIGNED_INTERNAL_UNIT_NODE, Me._assignedInternalUnit, XmlSectionValueNodeType.Node)
        End If
        section.AddChildNode(_UNIT_NODE, Me.Unit, XmlSectionValueNodeType.Node)
        section.AddChildNode(_ALIGNMENT_NODE, Me.Alignment.ToString, XmlSectionValueNodeType.Node)
        section.AddChildNode(_CELL_TYPE_NODE, Me.CellType.ToString, XmlSectionValueNodeType.Node)
    End Sub

    ''' <summary>
    ''' Requires ValueDelegate to be set, as every factory and the XML constructor do; the internal
    ''' name and unit, not the display ones, are passed on.
    ''' </summary>
    Public Function GetValue(ByVal modelFit As ModelFit) As ParameterResult
        Return Me.ValueDelegate.Invoke(modelFit, Me.InternalName, Me.InternalUnit)
    End Function

    ''' <summary>
    ''' Unlike GetValue, a missing formatter is checked explicitly and reported as
    ''' InvalidOperationException.
    ''' </summary>
    Public Function GetFormattedValue(ByVal result As ParameterResult) As String
        If Me.FormatterDelegate Is Nothing Then
            Throw New InvalidOperationException("No formatter defined.")
        End If
        Return Me.FormatterDelegate.Invoke(result)
    End Function

#Region "ICloneable"
    Public Function CloneMe() As Object Implements ICloneable.Clone
        Return Me.Clone()
    End Function

    ''' <summary>
    ''' MemberwiseClone copies every field, including both delegates, so a clone computes and
    ''' formats values exactly like the source column; all fields are strings, enums, booleans or
    ''' delegates, so setting a property on one copy does not change the other.
    ''' </summary>
    Public Function Clone() As ColumnDefinition
        Return DirectCast(Me.MemberwiseClone(), ColumnDefinition)
    End Function
#End Region

    ''' <summary>
    ''' Right-aligned numeric column whose Name and Unit double as the internal name and unit passed
    ''' to ModelFit.ParameterValue.
    ''' </summary>
    Public Shared Function CreateParameterValueColumn(ByVal name As String, ByVal unit As String) As ColumnDefinition
        Dim newColumn As ColumnDefinition = New ColumnDefinition() With { _
            .ColumnType = ColumnType.ParameterValue, _
            .Name = name, _
            .Unit = unit, _
            .Alignment = ColumnAlignment.Right}
        AssignParameterValueColumnDelegates(newColumn)
        Return newColumn
    End Function

    ''' <summary>
    ''' The unit is forced empty, so NameAndUnit equals the name alone.
    ''' </summary>
    Public Shared Function CreateReportParameterValueColumn(ByVal name As String) As ColumnDefinition
        Dim newColumn As ColumnDefinition = New ColumnDefinition() With { _
            .ColumnType = ColumnType.ReportParameterValue, _
            .Name = name, _
            .Unit = String.Empty, _
            .Alignment = ColumnAlignment.Right}
        AssignReportParameterValueColumnDelegates(newColumn)
        Return newColumn
    End Function

    ''' <summary>
    ''' Example: internalName "ka" gives Name "SE(ka)" with InternalName "ka"; the unit goes to
    ''' Unit, so InternalUnit falls back to it and NameAndUnit shows it.
    ''' </summary>
    Public Shared Function CreateParameterStandardErrorColumn(ByVal internalName As String, ByVal unit As String) As ColumnDefinition
        Dim column As New ColumnDefinition
        With column
            .ColumnType = ColumnType.ParameterStandardError
            .Name = String.Format(NumberFormatInfo.InvariantInfo, "SE({0})", internalName)
            .InternalName = internalName
            .Unit = unit
            .Alignment = ColumnAlignment.Right
        End With
        AssignParameterStandardErrorColumnDelegates(column)
        Return column
    End Function

    ''' <summary>
    ''' Here the unit goes to InternalUnit and Unit stays unset, so NameAndUnit is just "T(ka)" and
    ''' two T columns for the same name with different units compare equal.
    ''' </summary>
    Public Shared Function CreateParameterTValueColumn(ByVal internalName As String, ByVal internalUnit As String) As ColumnDefinition
        Dim column As New ColumnDefinition
        With column
            .ColumnType = ColumnType.ParameterTValue
            .Name = String.Format(NumberFormatInfo.InvariantInfo, "T({0})", internalName)
            .InternalName = internalName
            .InternalUnit = internalUnit
            .Alignment = ColumnAlignment.Right
        End With
        AssignParameterTValueColumnDelegates(column)
        Return column
    End Function

    ''' <summary>
    ''' Example: annotationName "Note" gives Name "Annot:Note"; left-aligned because the formatter
    ''' returns the result's Text rather than a formatted number.
    ''' </summary>
    Public Shared Function CreateAnnotationColumn(ByVal annotationName As String) As ColumnDefinition
        Dim column As New ColumnDefinition
        With column
            .ColumnType = ColumnType.Annotation
            .Name = String.Format(NumberFormatInfo.InvariantInfo, "Annot:{0}", annotationName)
            .InternalName = annotationName
            .InternalUnit = annotationName
            .Alignment = ColumnAlignment.Left
        End With
        AssignAnnotationCommentColumnDelegates(column)
        Return column
    End Function

    ''' <summary>
    ''' Example: curveNumber 2 gives Name "Rmax, curve 2", Unit "RU", NameAndUnit "Rmax, curve 2
    ''' (RU)"; invariant formatting keeps that identity the same in every culture.
    ''' </summary>
    Public Shared Function CreateRmaxCurveColumn(ByVal curveNumber As Integer) As ColumnDefinition
        Dim newColumn As ColumnDefinition = New ColumnDefinition() With { _
            .ColumnType = ColumnType.RmaxCurve, _
            .Name = "Rmax, curve " + curveNumber.ToString(NumberFormatInfo.InvariantInfo), _
            .Unit = "RU", _
            .Alignment = ColumnAlignment.Right}
        AssignRmaxCurveColumnDelegates(newColumn)
        Return newColumn
    End Function
    ''' <summary>
    ''' Only NameAndUnit is compared, ordinally, so type, flags, internal name and delegates are
    ''' ignored; columns of different types with the same name and unit are equal.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim cd As ColumnDefinition = TryCast(obj, ColumnDefinition)
        Return cd IsNot Nothing AndAlso String.Equals(Me.NameAndUnit, cd.NameAndUnit, StringComparison.Ordinal)
    End Function

    ''' <summary>
    ''' Hashes the same string Equals compares, so equal columns share a hash code in collections.
    ''' </summary>
    Public Overrides Function GetHashCode() As Integer
        Return Me.NameAndUnit.GetHashCode()
    End Function

    Public Overrides Function ToString() As String
        Return Me.NameAndUnit
    End Function

#End Region

#Region " Private "

    ''' <summary>
    ''' A result in Fitted format is shown as Exponential; every other format is passed through
    ''' unchanged.
    ''' </summary>
    Private Shared Sub AssignParameterValueColumnDelegates(ByVal column As ColumnDefinition)
        column.ValueDelegate = _
            Function(modelFit As ModelFit, internalName As String, internalUnit As String) modelFit.ParameterValue(internalName, internalUnit)
        column.FormatterDelegate = _
            Function(result As ParameterResult) Util.ParamValueString(If(result.Format = EnumsAndHelp.PrmFormat.Fitted, EnumsAndHelp.PrmFormat.Exponential, result.Format), result)
    End Sub

    ''' <summary>
    ''' The value lookup uses only the internal name; the internal unit argument is ignored.
    ''' </summary>
    Private Shared Sub AssignReportParameterValueColumnDelegates(ByVal column As ColumnDefinition)
        column.ValueDelegate = _
            Function(modelFit As ModelFit, internalName As String, internalUnit As String) modelFit.ReportParameterValue(internalName)
        column.FormatterDelegate = _
            Function(result As ParameterResult) Util.ParamValueString(result.Format, result)
    End Sub

    ''' <summary>
    ''' Looks up the standard error by internal name and unit, and formats it in the result's own
    ''' format.
    ''' </summary>
    Private Shared Sub AssignParameterStandardErrorColumnDelegates(ByVal column As ColumnDefinition)
        column.ValueDelegate = _
            Function(modelFit As ModelFit, internalName As String, internalUnit As String) modelFit.ParameterStandardError(internalName, internalUnit)
        column.FormatterDelegate = _
            Function(result As ParameterResult) Util.ParamValueString(result.Format, result)
    End Sub

    ''' <summary>
    ''' Like the report value column, only the internal name reaches ModelFit.ParameterTValue.
    ''' </summary>
    Private Shared Sub AssignParameterTValueColumnDelegates(ByVal column As ColumnDefinition)
        column.ValueDelegate = _
            Function(modelFit As ModelFit, internalName As String, internalUnit As String) modelFit.ParameterTValue(internalName)
        column.FormatterDelegate = _
            Function(result As ParameterResult) Util.ParamValueString(result.Format, result)
    End Sub

    ''' <summary>
    ''' The value is looked up by annotation name alone; the formatter returns the result's Text
    ''' with no numeric formatting.
    ''' </summary>
    Private Shared Sub AssignAnnotationCommentColumnDelegates(ByVal column As ColumnDefinition)
        column.ValueDelegate = _
            Function(modelFit As ModelFit, internalName As String, internalUnit As String) modelFit.AnnotationCommentValue(internalName)
        column.FormatterDelegate = _
            Function(result As ParameterResult) result.Text
    End Sub

    ''' <summary>
    ''' Rmax columns reuse the parameter-value delegates, so their values come from
    ''' ModelFit.ParameterValue with the column's name and "RU" unless overrides are assigned.
    ''' </summary>
    Private Shared Sub AssignRmaxCurveColumnDelegates(ByVal column As ColumnDefinition)
        AssignParameterValueColumnDelegates(column)
    End Sub

#End Region

End Class
