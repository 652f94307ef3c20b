''' <summary>
''' Holds a sample's file number and name, which are fixed at construction, along with a ligand name
''' and curve-name combination that callers can replace later. The constructor assigns the last two
''' through their property setters. Since those setters only store the value, the result matches a
''' direct field assignment. The class stores no key and overrides no equality, so two items with
''' the same values remain distinct objects.
''' </summary>
Public Class SampleItem
    Private ReadOnly _fileNumber As Integer
    Private ReadOnly _sampleName As String
    Private _LigandName As String
    Private _CurveNameCombination As CurveNameCombination

    Public ReadOnly Property FileNumber() As Integer
        Get
            Return _fileNumber
        End Get
    End Property

    Public ReadOnly Property SampleName() As String
        Get
            Return _sampleName
        End Get
    End Property

    Public Property LigandName() As String
        Get
            Return _LigandName
        End Get
        Set(ByVal value As String)
            _LigandName = value
        End Set
    End Property

    Public Property CurveNameCombination() As CurveNameCombination
        Get
            Return _CurveNameCombination
        End Get
        Set(ByVal value As CurveNameCombination)
            _CurveNameCombination = value
        End Set
    End Property

    Public Sub New(ByVal fileNumber As Integer, ByVal sampleName As String, ByVal ligandName As String, ByVal curveNameCombination As CurveNameCombination)
        _fileNumber = fileNumber
        _sampleName = sampleName
        Me.LigandName = ligandName
        Me.CurveNameCombination = curveNameCombination
    End Sub
End Class
