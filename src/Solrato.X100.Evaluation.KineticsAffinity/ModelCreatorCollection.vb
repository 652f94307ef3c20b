' Builds the list of fit models a user can choose from. Predefined models come from add-in
' assemblies next to this one, and only types whose topmost base class is ModelBase are taken.
' User-defined models come from the UserDefinedModels file, but only when the collection is not
' limited to predefined models and the plus package is active. Each model is recorded as a
' ModelCreatorItem that holds either a .NET type or an XML section. The list is sorted with
' predefined models first, and callers get a fresh ModelBase for each lookup by display name or
' class name.
#Region " Imports "
Imports System.IO
Imports Solrato.XmlManagement
Imports Solrato.X100.SharedModules
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.X100.Evaluation.EvaluationManagement
#End Region

#Region "ModelCreatorCollection"

Public Class ModelCreatorCollection : Implements IEnumerable

#Region " Member variables "
    Private _modelCreators As New ArrayList
#End Region

#Region " Constructors "

    Friend Sub New(ByVal onlyPreDefined As Boolean)
        ReadPreDefinedModels()
        ' Plain And evaluates both operands; user models are added only when both conditions hold.
        If Not onlyPreDefined And EvaluationManager.PlusPackage Then

            ReadUserDefinedModels()
        End If
        ' Sorting goes through ModelCreatorItem.CompareTo: predefined before user-defined, then by
        ' display name.
        _modelCreators.Sort()
    End Sub

#End Region

#Region " Pre defined models "

    Private Sub ReadPreDefinedModels()

        Dim path As String = Me.GetType().Assembly.Location
        ' Add-in libraries are looked for in the folder of this assembly.
        path = System.IO.Path.GetDirectoryName(path)

        Dim dirInfo As DirectoryInfo = New DirectoryInfo(path)

        If Not dirInfo.Exists Then Exit Sub
        Dim t As Type
        Dim modelcreatorItem As ModelCreatorItem
        ' Only files named with this prefix are considered, and the EndsWith test keeps only those
        ' ending exactly in ".dll".
        For Each fInfo As FileInfo In dirInfo.GetFiles("Solrato.X100.Evaluation.KineticsAffinity.Models*")
            If fInfo.Name.EndsWith(".dll") Then
                Try
                    Dim assemblyTypes As Type() = Reflection.Assembly.LoadFrom(fInfo.FullName).GetTypes()
                    For Each t In assemblyTypes
                        Dim baseType As Type = t
                        ' Walks up to the ancestor just below Object. The comparison uses full
                        ' names rather than Type identity.
                        While baseType.BaseType IsNot Nothing AndAlso baseType.BaseType IsNot GetType(Object)
                            baseType = baseType.BaseType
                        End While
                        If baseType.FullName = GetType(ModelBase).FullName Then
                            modelcreatorItem = New ModelCreatorItem
                            If modelcreatorItem.Create(t) Then
                                _modelCreators.Add(modelcreatorItem)
                            End If
                        End If

                    Next
                Catch ex As Exception

                End Try
            End If
        Next

    End Sub

#End Region

#Region " User defined models "

    Private Sub ReadUserDefinedModels()
        Dim userDefinedModels As New UserDefinedModels
        userDefinedModels.OpenFromFile()
        For Each modelSection As XmlSection In userDefinedModels
            Dim modelCreatorItem As New ModelCreatorItem
            If modelCreatorItem.Create(modelSection) Then
                _modelCreators.Add(modelCreatorItem)
            End If
        Next
    End Sub

#End Region

#Region " Public methods "

    ''' <summary>
    ''' Returns a new instance for the first exact display-name match, or Nothing.
    ''' </summary>
    Friend Function CreateModelFromDisplayName(ByVal displayName As String) As ModelBase
        For Each modelCreatorItem As ModelCreatorItem In _modelCreators
            If modelCreatorItem.DisplayName = displayName Then
                Return modelCreatorItem.CreateInstance()
            End If
        Next

        Return Nothing
    End Function

    Friend Function CreateModelFromClassName(ByVal className As String) As ModelBase
        For Each modelCreatorItem As ModelCreatorItem In _modelCreators
            ' ClassName is the short type name without its namespace.
            If modelCreatorItem.ClassName = className Then
                Return modelCreatorItem.CreateInstance()
            End If
        Next

        Return Nothing
    End Function


    Public ReadOnly Property Count() As Integer
        Get
            Return _modelCreators.Count
        End Get
    End Property

#End Region

#Region " IEnumerable "

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return _modelCreators.GetEnumerator()
    End Function

#End Region

End Class

#End Region

#Region " ModelCreatorItem "

Public Class ModelCreatorItem : Implements IComparable

#Region " Member variables "
    Private _classType As Type
    Private _modelSection As XmlSection
    Private _displayName As String
    Private _modelType As EnumsAndHelp.KineticsAffinityMode
    Private _preDefined As Boolean
    Private _modelDescripton As String
#End Region

    Friend Sub New()
    End Sub

    Friend Function Create(ByVal classObject As Type) As Boolean
        _classType = classObject
        ' A throwaway instance is created only to read its name, description and mode. A model
        ' marked plus-only is rejected when the plus package is not active.
        Dim model As ModelBase = CType(_classType.Assembly.CreateInstance(_classType.FullName, True), ModelBase)
        If model.OnlyWithPlusPackage And Not EvaluationManager.PlusPackage Then
            Return False
        End If
        _displayName = model.ModelName
        _modelDescripton = model.ModelDescription
        _modelType = model.ModelType()
        _preDefined = True
        model = Nothing
        Return True

    End Function

    Friend Function Create(ByVal modelSection As XmlSection) As Boolean
        _classType = Nothing
        _modelSection = modelSection
        ' User-defined sections must carry Name and Type attributes; Type is parsed by
        ' KineticsAffinityMode member name.
        _displayName = _modelSection.GetAttribute("Name").Value
        Dim tempString As String = _modelSection.GetAttribute("Type").Value
        _modelType = CType([Enum].Parse(GetType(EnumsAndHelp.KineticsAffinityMode), tempString), EnumsAndHelp.KineticsAffinityMode)
        _preDefined = False
        _modelDescripton = _modelSection.GetString("Description")
        Return True
    End Function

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

    ''' <summary>
    ''' Each call returns a new model: by reflection for predefined types, or built from the stored
    ''' XML section for user-defined models.
    ''' </summary>
    Friend Function CreateInstance() As ModelBase
        If _preDefined Then
            Return CreatePreDefinedModel()
        End If

        Return CreateUserDefinedModel()
    End Function

    Private Function CreatePreDefinedModel() As ModelBase
        Return CType(_classType.Assembly.CreateInstance(_classType.FullName, True), ModelBase)
    End Function

    Private Function CreateUserDefinedModel() As ModelBase
        ' Only Kinetics and Affinity modes have user-defined model classes; any other mode yields
        ' Nothing.
        Select Case _modelType
            Case EnumsAndHelp.KineticsAffinityMode.Kinetics
                Return New ModelKineticsUserDefined(_modelSection)
            Case EnumsAndHelp.KineticsAffinityMode.Affinity
                Return New ModelAffinityUserDefined(_modelSection)
            Case Else
                Return Nothing
        End Select
    End Function

    Friend Function IsPreDefined() As Boolean
        Return _preDefined
    End Function

    Friend Function GetModelDefinition() As XmlSection
        If Not IsPreDefined() Then Return Nothing
        ' The definition is the embedded resource "<ClassName>.xml", resolved in the namespace of
        ' the model type. User-defined items return Nothing.
        Dim resource As String = ClassName & ".xml"
        Dim str As Stream = _classType.Assembly.GetManifestResourceStream(_classType, resource)
        Using reader As New System.IO.StreamReader(str)
            Return New XmlSection(reader.ReadToEnd())
        End Using
    End Function

    ''' <summary>
    ''' Objects that are not ModelCreatorItem compare as equal. Between two predefined or two
    ''' user-defined items, the culture-aware String.CompareTo on display names decides the order,
    ''' so "Bivalent" sorts before "Langmuir".
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        If Not TypeOf (obj) Is ModelCreatorItem Then Return 0
        Dim other As ModelCreatorItem = CType(obj, ModelCreatorItem)

        If IsPreDefined() And Not other.IsPreDefined() Then
            Return -1
        End If

        If Not IsPreDefined() And other.IsPreDefined() Then
            Return 1
        End If

        Return _displayName.CompareTo(other.DisplayName)
    End Function
End Class

#End Region
