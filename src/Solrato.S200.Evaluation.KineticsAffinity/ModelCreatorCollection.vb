' Builds and holds the list of model creators from which kinetics and affinity models are
' instantiated by display name or class name. The constructor fills the list once: first
' pre-defined models found by reflection in assemblies next to this one, then (unless restricted)
' user-defined models read through UserDefinedModels, and finally it sorts the list with
' ModelCreatorItem's ordering. After construction the list is only read, by the lookups, the
' availability check, Count and enumeration. GetModelModes decides which creator modes count as
' matching a requested mode.
Imports System.IO
Imports System.Reflection
Imports Solrato.XmlManagement
Imports Solrato.Framework.XmlSerialization

Public Class ModelCreatorCollection
    Implements IEnumerable(Of ModelCreatorItem)

#Region "Fields"

    ' Readonly, once filled in initialization:
    ' (no need for lock for concurrent access)
    Private _modelCreators As List(Of ModelCreatorItem)

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Passing True skips user-defined models. The sort runs last, so pre-defined creators come
    ''' before user-defined ones and each group is ordered by display name, whatever the load order.
    ''' </summary>
    Friend Sub New(ByVal onlyPreDefined As Boolean)
        _modelCreators = New List(Of ModelCreatorItem)

        'first add the pre-defined models
        ReadPreDefinedModels()

        If Not onlyPreDefined Then
            'then add the user defined models
            ReadUserDefinedModels()
        End If

        'now sort
        _modelCreators.Sort()
    End Sub

#End Region

#Region "Methods"

#Region "Private"

    Private Sub ReadPreDefinedModels()
        ' Searches the folder that holds this assembly's file, not the working directory.
        Dim path As String = Me.GetType().Assembly.Location
        path = System.IO.Path.GetDirectoryName(path)
        Dim dir As New DirectoryInfo(path)
        If dir.Exists Then
            ' A file must both start with this prefix and end in ".dll" before it is loaded.
            For Each file As FileInfo In dir.GetFiles("Solrato.S200.Evaluation.KineticsAffinity.Models*")
                If file.Name.EndsWith(".dll") Then
                    Try
                        ' An exception while loading the file or listing its types drops the rest
                        ' of that file. Creators already added from it stay, and the next file is
                        ' still scanned.
                        For Each typeObj As Type In [Assembly].LoadFrom(file.FullName).GetTypes()
                            Dim t As Type = typeObj
                            ' Climbs to the topmost base class below Object. A type qualifies when
                            ' that root is ModelBase, so indirect subclasses count too. The root
                            ' is compared by FullName, not by type identity.
                            While t.BaseType IsNot Nothing AndAlso t.BaseType IsNot GetType(Object)
                                t = t.BaseType
                            End While

                            If t.FullName = GetType(ModelBase).FullName Then
                                Dim creator As New ModelCreatorItem()
                                ' Create returns False for plus-package-only models, which leaves
                                ' them out.
                                If creator.Create(typeObj) Then
                                    _modelCreators.Add(creator)
                                End If
                            End If
                        Next
                    Catch ex As Exception
                    End Try
                End If
            Next
        End If
    End Sub

    Private Sub ReadUserDefinedModels()
        Dim userDefinedModels As New UserDefinedModels
        userDefinedModels.OpenFromFile()
        For Each section As XmlSection In userDefinedModels
            Dim creator As New ModelCreatorItem()

            If creator.Create(section) Then
                _modelCreators.Add(creator)
            End If
        Next
    End Sub

    Friend Function CreateModelFromDisplayName(ByVal modelType As EnumsAndHelp.KineticsAffinityMode, ByVal displayName As String) As ModelBase
        ' Screen modes are looked up as their base mode, so KineticScreen finds Kinetics creators
        ' and AffinityScreen finds Affinity ones.
        Select Case modelType
            Case EnumsAndHelp.KineticsAffinityMode.KineticScreen
                modelType = EnumsAndHelp.KineticsAffinityMode.Kinetics
            Case EnumsAndHelp.KineticsAffinityMode.AffinityScreen
                modelType = EnumsAndHelp.KineticsAffinityMode.Affinity
        End Select

        ' Takes the first match in sorted order, so a pre-defined model wins over a user-defined
        ' one with the same mode and name.
        Dim modelToCopy As ModelCreatorItem = _
            _modelCreators.FirstOrDefault(Function(m) m.ModelType = modelType _
                                                  AndAlso m.DisplayName = displayName)

        If modelToCopy IsNot Nothing Then
            ' Each call returns a new model instance.
            Return modelToCopy.CreateInstance()
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Matches on the short type name without namespace. The first match in sorted order wins.
    ''' </summary>
    Friend Function CreateModelFromClassName(ByVal className As String) As ModelBase

        For Each m As ModelCreatorItem In _modelCreators
            If m.ClassName = className Then
                Return m.CreateInstance()
            End If
        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Looks for the first creator whose mode is accepted for the requested mode and whose display
    ''' name equals model.ModelName (ordinal), and judges only that creator. For example, mode
    ''' KineticScreen accepts Kinetics and KineticScreen. A user-defined Kinetics creator named like
    ''' the model, with hash h1 against the model's h2, returns False even if a later creator would
    ''' match.
    ''' </summary>
    Friend Function VerifyModelAvailable(ByVal model As ModelBase, ByVal mode As EnumsAndHelp.KineticsAffinityMode) As Boolean

        Dim modes() As EnumsAndHelp.KineticsAffinityMode = GetModelModes(mode)

        For Each m As ModelCreatorItem In _modelCreators
            If Array.IndexOf(modes, m.ModelType) > -1 AndAlso _
                String.Equals(m.DisplayName, model.ModelName, StringComparison.Ordinal) Then

                If m.IsPreDefined Then
                    'two pre-defined models cannot be different anymore networks will synch
                    Return True
                Else
                    ' If either hash is missing, the model is accepted. Otherwise the hashes must
                    ' be equal, ordinal.
                    If String.IsNullOrEmpty(m.HashValue) OrElse _
                        String.IsNullOrEmpty(model.HashValue) Then

                        'probably during installation, do not complain
                        Return True
                    Else
                        Return String.Equals(m.HashValue, model.HashValue, StringComparison.Ordinal)
                    End If
                End If

            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' A plain mode accepts only itself, and a screen mode also accepts its base mode. Any other
    ''' value throws InvalidOperationException.
    ''' </summary>
    Friend Shared Function GetModelModes(ByVal mode As EnumsAndHelp.KineticsAffinityMode) As EnumsAndHelp.KineticsAffinityMode()
        Select Case mode
            Case EnumsAndHelp.KineticsAffinityMode.Kinetics, EnumsAndHelp.KineticsAffinityMode.Affinity
                Return New EnumsAndHelp.KineticsAffinityMode() {mode}
            Case EnumsAndHelp.KineticsAffinityMode.KineticScreen
                Return New EnumsAndHelp.KineticsAffinityMode() {EnumsAndHelp.KineticsAffinityMode.Kinetics, EnumsAndHelp.KineticsAffinityMode.KineticScreen}
            Case EnumsAndHelp.KineticsAffinityMode.AffinityScreen
                Return New EnumsAndHelp.KineticsAffinityMode() {EnumsAndHelp.KineticsAffinityMode.Affinity, EnumsAndHelp.KineticsAffinityMode.AffinityScreen}
            Case Else
                Throw New InvalidOperationException("Mode not supported.")
        End Select
    End Function

#End Region

#End Region

#Region "Properties"

    Public ReadOnly Property Count() As Integer
        Get
            Return _modelCreators.Count
        End Get
    End Property

#End Region

#Region "Enumeration"

    ''' <summary>
    ''' Both enumerators walk the sorted list directly.
    ''' </summary>
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _modelCreators.GetEnumerator()
    End Function

    Public Function GetEnumerator1() As IEnumerator(Of ModelCreatorItem) Implements IEnumerable(Of ModelCreatorItem).GetEnumerator
        Return _modelCreators.GetEnumerator()
    End Function

#End Region

End Class
