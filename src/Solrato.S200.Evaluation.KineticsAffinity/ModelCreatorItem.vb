' Describes one available model, either a pre-defined ModelBase subclass found by reflection or a
' user-defined model kept as an XML section, and creates fresh ModelBase instances for it. One of
' the two Create overloads must be called first. It fills the cached name, mode, description, math
' model type and hash that the collection searches and compares, and it sets the pre-defined flag
' on which CreateInstance, GetModelDefinition and sorting branch. CompareTo puts pre-defined items
' before user-defined ones, then orders by display name.
Imports System.IO
Imports System.Xml
Imports Solrato.Framework.XmlSerialization
Imports Solrato.XmlManagement

Public Class ModelCreatorItem
    Implements IComparable

#Region "Fields"

    ''' <summary>
    ''' Set only by the type overload of Create. The XML overload clears it, and ClassName and
    ''' GetModelDefinition read it.
    ''' </summary>
    Private _classType As Type
    Private _modelSection As XmlSection
    Private _displayName As String
    Private _modelType As EnumsAndHelp.KineticsAffinityMode
    Private _preDefined As Boolean
    Private _modelDescripton As String
    Private _mathModelType As Solrato.Math.MathModelType
    ''' <summary>
    ''' Pre-defined items copy the model's own hash, while user-defined items hash their section's
    ''' XML. Any change to the section text therefore changes the hash.
    ''' </summary>
    Private _hashValue As String

#End Region

#Region "Constructors"

    Friend Sub New()
        'nothing to do
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Creates one throwaway instance (type name matched ignoring case) only to read its metadata.
    ''' A type whose instance cannot be cast to ModelBase makes the cast throw.
    ''' </summary>
    Friend Function Create(ByVal classObject As Type) As Boolean

        _classType = classObject
        Dim model As ModelBase = CType(_classType.Assembly.CreateInstance(_classType.FullName, True), ModelBase)
        If model.OnlyWithPlusPackage Then
            Return False
        End If
        _displayName = model.ModelName
        _modelDescripton = model.ModelDescription
        _modelType = model.ModelType
        _hashValue = model.HashValue
        _preDefined = True

        ' Only Kinetics and Affinity set a math model type. Other modes keep the field's default.
        Select Case _modelType
            Case EnumsAndHelp.KineticsAffinityMode.Kinetics
                _mathModelType = Solrato.Math.MathModelType.KineticFunction
            Case EnumsAndHelp.KineticsAffinityMode.Affinity
                _mathModelType = Solrato.Math.MathModelType.AffinityFunction
        End Select

        model = Nothing
        Return True

    End Function

    ''' <summary>
    ''' The section needs Name and Type attributes. Type must name a KineticsAffinityMode member, or
    ''' Enum.Parse throws. The ExpressionType setting is preferred, with FormulaType as the
    ''' fallback. This overload always returns True.
    ''' </summary>
    Friend Function Create(ByVal modelSection As XmlSection) As Boolean
        _classType = Nothing
        _modelSection = modelSection
        _displayName = _modelSection.GetAttribute("Name").Value

        Dim modelTypeString As String = _modelSection.GetAttribute("Type").Value
        _modelType = CType([Enum].Parse(GetType(EnumsAndHelp.KineticsAffinityMode), modelTypeString), EnumsAndHelp.KineticsAffinityMode)

        Dim expressionTypeName As String
        If modelSection.ContainsSetting("ExpressionType") Then
            expressionTypeName = "ExpressionType"
        Else
            expressionTypeName = "FormulaType"
        End If
        _mathModelType = ModelBase.StringToModelType(modelSection.GetString(expressionTypeName))

        _preDefined = False
        _modelDescripton = _modelSection.GetString("Description")
        _hashValue = Util.GetMd5Hash(_modelSection.ToXml())
        Return True

    End Function

    ''' <summary>
    ''' Each call builds a new instance: from the type for pre-defined items, or from the stored
    ''' section otherwise.
    ''' </summary>
    Friend Function CreateInstance() As ModelBase

        If _preDefined Then
            Return CreatePreDefinedModel()
        Else
            Return CreateUserDefinedModel()
        End If

    End Function

    Private Function CreatePreDefinedModel() As ModelBase

        Return CType(_classType.Assembly.CreateInstance(_classType.FullName, True), ModelBase)

    End Function

    Private Function CreateUserDefinedModel() As ModelBase

        ' Only Kinetics and Affinity sections yield a model. Any other mode returns Nothing.
        Select Case _modelType
            Case EnumsAndHelp.KineticsAffinityMode.Kinetics
                Return New ModelKineticsUserDefined(_modelSection)
            Case EnumsAndHelp.KineticsAffinityMode.Affinity
                Return New ModelAffinityUserDefined(_modelSection)
        End Select
        Return Nothing

    End Function

    Friend Function IsPreDefined() As Boolean

        Return _preDefined

    End Function

    ''' <summary>
    ''' User-defined items return Nothing. Pre-defined ones read the embedded resource
    ''' "&lt;ClassName&gt;.xml", resolved in the namespace of their class.
    ''' </summary>
    Friend Function GetModelDefinition() As XmlSection

        If Not IsPreDefined() Then
            Return Nothing
        End If

        Dim xmlResourceName As String = Me.ClassName + ".xml"
        Using s As Stream = _classType.Assembly.GetManifestResourceStream(_classType, xmlResourceName)
            Using reader As New StreamReader(s)
                Dim xml As String = reader.ReadToEnd()
                Return New XmlSection(xml, New XmlDocument())
            End Using
        End Using

    End Function

#Region "IComparable Members"

    ''' <summary>
    ''' An argument that is not a ModelCreatorItem compares as equal. Example: a pre-defined "B"
    ''' against a user-defined "A" returns -1, so "B" sorts first. Two items in the same group
    ''' compare by display name with the culture-sensitive String.CompareTo.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim other As ModelCreatorItem = TryCast(obj, ModelCreatorItem)
        If other Is Nothing Then
            Return 0
        End If

        'first pre-defined models
        If Me.IsPreDefined And Not other.IsPreDefined Then
            Return -1
        ElseIf Not Me.IsPreDefined And other.IsPreDefined Then
            Return 1
        Else
            'both pre-defined or user defined (=>sort on displayname)
            Return _displayName.CompareTo(other.DisplayName)
        End If

    End Function

#End Region
#End Region

#Region "Properties"

    ''' <summary>
    ''' Short type name without namespace, available only when _classType is set.
    ''' </summary>
    Friend ReadOnly Property ClassName() As String
        Get
            Return _classType.Name
        End Get
    End Property

    Friend ReadOnly Property DisplayName() As String
        Get
            Return _displayName
        End Get
    End Property

    Friend ReadOnly Property ModelType() As EnumsAndHelp.KineticsAffinityMode
        Get
            Return _modelType
        End Get
    End Property

    Friend ReadOnly Property ModelDescription() As String
        Get
            Return _modelDescripton
        End Get
    End Property

    Friend ReadOnly Property MathModelType() As Solrato.Math.MathModelType
        Get
            Return _mathModelType
        End Get
    End Property

    Friend ReadOnly Property HashValue() As String
        Get
            Return _hashValue
        End Get
    End Property

#End Region

End Class
