' Holds one evaluation's state: an evaluation temperature, ligand, sample and model strings, two
' name-to-value Hashtables (ThermodynamicParameters and ThermodynamicParametersSE), and a
' dictionary of kinetic affinity item collections grouped by ligand-sample key. Callers fill the
' dictionary with AddKineticAffinityGroup and the first table with AddThermodynamicParameter, or
' replace either table through its property. Clone gives its own copy of each group collection,
' but it shares both parameter tables with the source.
Option Strict On
Option Explicit On 

Imports System.Collections.Generic
Imports Solrato.S200.Evaluation.Shared

Friend Class KineticAffinityData
    Implements ICloneable

    Public Sub New()
        MyBase.New()
    End Sub

    Friend Property EvaluationTemperature() As Double
        Get
            Return _evaluationTemperature
        End Get
        Set(ByVal Value As Double)
            _evaluationTemperature = Value
        End Set
    End Property

    ''' <summary>
    ''' Replacing the dictionary changes what AddKineticAffinityGroup and Clone work on. Keys
    ''' compare by their ligand and sample names.
    ''' </summary>
    Friend Property KineticAffinityGroupCollection() As Dictionary(Of LigandSampleKey, KineticAffinityItemCollection)
        Get
            Return _kineticAffinityGroupCollection
        End Get
        Set(ByVal Value As Dictionary(Of LigandSampleKey, KineticAffinityItemCollection))
            _kineticAffinityGroupCollection = Value
        End Set
    End Property

    Friend Property ThermodynamicParameters() As Hashtable
        Get
            Return _thermodynamicParameters
        End Get
        Set(ByVal value As Hashtable)
            _thermodynamicParameters = value
        End Set
    End Property

    Friend Property ThermodynamicParametersSE() As Hashtable
        Get
            Return _thermodynamicParametersSE
        End Get
        Set(ByVal value As Hashtable)
            _thermodynamicParametersSE = value
        End Set
    End Property

    Friend Property Ligand() As String
        Get
            Return _selectedLigand
        End Get
        Set(ByVal value As String)
            _selectedLigand = value
        End Set
    End Property

    Friend Property Sample() As String
        Get
            Return _selectedSample
        End Get
        Set(ByVal value As String)
            _selectedSample = value
        End Set
    End Property

    Friend Property Model() As String
        Get
            Return _selectedModel
        End Get
        Set(ByVal value As String)
            _selectedModel = value
        End Set
    End Property

    Friend Sub AddKineticAffinityGroup(ByVal key As LigandSampleKey, ByVal theKineticAffinityItemCollection As KineticAffinityItemCollection)

        ' Dictionary.Add throws ArgumentException if an equal key is already present. Keys are
        ' equal when their joined names and their ligand name lengths match, so adding ("A", "S1")
        ' twice fails.
        _kineticAffinityGroupCollection.Add(key, theKineticAffinityItemCollection)
    End Sub

    Friend Sub AddThermodynamicParameter(ByVal parameterName As String, ByVal parameterValue As Double)

        ' Hashtable.Add throws if the name is already present or is Nothing. The Double is stored
        ' boxed, in whichever table the ThermodynamicParameters property last set.
        _thermodynamicParameters.Add(parameterName, parameterValue)
    End Sub

    Friend Function Clone() As Object Implements ICloneable.Clone
        Dim anInstance As New KineticAffinityData
        With anInstance
            ' Each group collection is copied through its own ICloneable.Clone, so the copy gets
            ' its own KineticAffinityItemCollection objects. The keys are reused, because
            ' LigandSampleKey fields are read-only.
            For Each key As LigandSampleKey In _kineticAffinityGroupCollection.Keys
                ._kineticAffinityGroupCollection.Add(key, DirectCast(DirectCast(_kineticAffinityGroupCollection(key), ICloneable).Clone, KineticAffinityItemCollection))
            Next
            ._evaluationTemperature = _evaluationTemperature
            ._selectedModel = _selectedModel
            ._selectedLigand = _selectedLigand
            ._selectedSample = _selectedSample
            ' These lines copy references, so the copy and the source share both Hashtables. A
            ' parameter added to one also appears in the other.
            ._thermodynamicParameters = _thermodynamicParameters
            ._thermodynamicParametersSE = _thermodynamicParametersSE
            Clone = anInstance
        End With
    End Function
    ''' <summary>
    ''' The field initializers let the Add methods work on a new instance without setting the
    ''' properties first. If a property is set to Nothing, the matching Add throws
    ''' NullReferenceException.
    ''' </summary>
    Private _kineticAffinityGroupCollection As New Dictionary(Of LigandSampleKey, KineticAffinityItemCollection)
    Private _evaluationTemperature As Double
    Private _thermodynamicParameters As New Hashtable
    Private _thermodynamicParametersSE As New Hashtable
    Private _selectedLigand As String
    Private _selectedSample As String
    Private _selectedModel As String


End Class
