' Holds the identifying and physical data of one sample series, along with its inclusion flag and
' position index. The key is built once in the constructor from the supplied values; XMLKey
' derives an alphanumeric-only form of it. Only Included, Index and DilutionFactor can change
' afterwards, and changing DilutionFactor does not alter the key.
Imports System.Text.RegularExpressions
Imports Solrato.Math
Imports Solrato.X100.SharedModules
Imports Solrato.XmlManagement

Public Class SampleSeriesInformation

#Region "Constants"

    Public Const KEY_COLUMN As String = "Key"

#End Region

#Region "Members"

    Private _key As String 'Sample,Ligand,Curve,Temp
    Private _fileNumber As String 'Used for initiating the selection after opening a project
    Private _sampleName As String
    Private _temperature As Integer
    Private _ligand As String
    Private _curveName As String
    Private _molecularWeight As Double
    Private _diffusionConstant As Double
    ''' <summary>
    ''' Stays 0 until the owner assigns a position through Index.
    ''' </summary>
    Private _index As Integer
    Private _included As Boolean
    Private _flowCellInformation As FlowCellInformation
    Private _flowCellNumber As Integer
    Private _dilutionFactor As Double

#End Region

#Region "Constructors"

    ''' <summary>
    ''' A new series always starts out included.
    ''' </summary>
    Public Sub New(ByVal fileNumber As Integer, ByVal sampleName As String, ByVal temperature As Integer, _
                   ByVal ligand As String, ByVal curveName As String, _
                   ByVal molecularWeight As Double, ByVal diffusionConstant As Double, ByVal flowCellNumber As Integer, ByVal flowcellInfo As FlowCellInformation, ByVal dilutionFactor As Double) 'New parameter DilutionFactor added

        'Create key
        _fileNumber = fileNumber
        _sampleName = sampleName
        _temperature = temperature
        _ligand = ligand
        _curveName = curveName
        _flowCellNumber = flowCellNumber 'User can overide the flow cell number.
        _molecularWeight = molecularWeight
        _diffusionConstant = diffusionConstant
        _included = True
        _flowCellInformation = flowcellInfo
        _dilutionFactor = dilutionFactor
        ' Temp reads _temperature, so that field must be set before this line. The fields are
        ' joined with no separators; for example, curve "Fc2", sample "S1", ligand "L",
        ' temperature 25, weight 150, diffusion 1, file 3 and dilution 2 give "Fc2S1L25150132".
        _key = curveName & sampleName & ligand & Temp.ToString & molecularWeight.ToString & diffusionConstant.ToString & fileNumber.ToString & dilutionFactor.ToString
    End Sub

#End Region

#Region "Friend Properties"

    Friend ReadOnly Property FlowCellInfo() As FlowCellInformation
        Get
            Return _flowCellInformation
        End Get
    End Property

    Friend ReadOnly Property FlowCellNumber() As Integer
        Get
            Return _flowCellNumber
        End Get
    End Property


    Friend Property Included() As Boolean
        Get
            Return _included
        End Get
        Set(ByVal value As Boolean)
            _included = value
        End Set
    End Property

    Friend Property Index() As Integer
        Get
            Return _index
        End Get
        Set(ByVal value As Integer)
            _index = value
        End Set
    End Property

    Friend ReadOnly Property FileNumber() As Integer
        Get
            ' The value was stored as text from an Integer, so CInt converts it back unchanged.
            Return CInt(_fileNumber)
        End Get
    End Property

    Friend ReadOnly Property Key() As String
        Get
            Return _key
        End Get
    End Property

    Friend ReadOnly Property XMLKey() As String
        Get
            Dim specialCharactersPattern As String = "[^A-Za-z0-9]"
            ' Removes every character that is not an ASCII letter or digit; for example, "Fc2 S-1"
            ' becomes "Fc2S1", and any decimal separator in the key disappears.
            Return Regex.Replace(Key, specialCharactersPattern, String.Empty)
        End Get
    End Property

    Friend ReadOnly Property Sample() As String
        Get
            Return _sampleName
        End Get
    End Property

    Friend ReadOnly Property Temp() As Integer
        Get
            Return _temperature
        End Get
    End Property

    Friend ReadOnly Property Ligand() As String
        Get
            Return _ligand
        End Get
    End Property

    Friend ReadOnly Property Curve() As String
        Get
            Return _curveName
        End Get
    End Property

    Friend ReadOnly Property MolecularWeight() As Double
        Get
            Return _molecularWeight
        End Get
    End Property

    Friend ReadOnly Property DiffusionConstant() As Double
        Get
            Return _diffusionConstant
        End Get
    End Property

    Friend ReadOnly Property SampleSeriesDisplayName() As String
        Get
            ' Combines the localized sample and curve labels, with five spaces between the two
            ' pairs.
            Return My.Resources.HEADER_COL_SAMPLE & ": " & _sampleName & "     " & _
                My.Resources.HEADER_COL_CURVE & ": " & _curveName
        End Get
    End Property

    Friend Property DilutionFactor() As Double
        Get
            Return _dilutionFactor
        End Get
        Set(ByVal value As Double)
            _dilutionFactor = value
        End Set
    End Property

#End Region

End Class
