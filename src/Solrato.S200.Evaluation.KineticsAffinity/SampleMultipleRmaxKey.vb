' Identifies one sample result by file number, sample name, temperature, ligand name and curve
' name combination. It is built either from values or from an XmlSection that Save wrote. Both
' constructors join the five values into one comma-separated key string and cache its hash.
' Equality, hashing and ToString all use that key, so the type works as a dictionary key. It also
' formats the values as a user message, a screening message or a file name, and can make a
' per-curve SampleDictionaryKey.
Option Strict On

Imports Solrato.XmlManagement
Imports System.IO
Imports System.Text

Public Class SampleMultipleRmaxKey

#Region "Fields, constants and properties"
    Private Const _SEPARATOR As String = ", "
    Private Const _FILE_NUMBER_NODE As String = "fileNumber"
    Private Const _SAMPLE_NAME_NODE As String = "sampleName"
    Private Const _TEMPERATURE_NODE As String = "temperature"
    Private Const _LIGAND_NAME_NODE As String = "ligandName"
    Private Const _CURVE_NAME_COMBINATION_SECTION As String = "curveNameCombination"

    ''' <summary>
    ''' All fields are ReadOnly and set only in a constructor, so the key and cached hash cannot go
    ''' stale.
    ''' </summary>
    Private ReadOnly _fileNumber As Integer
    Private ReadOnly _sampleName As String
    Private ReadOnly _temperature As Integer
    Private ReadOnly _ligandName As String
    Private ReadOnly _curveNameCombination As CurveNameCombination

    ''' <summary>
    ''' For file 3, sample "S1", temperature 25, ligand "L" and combined curve value "A", the key is
    ''' "3, S1, 25, L, A".
    ''' </summary>
    Private ReadOnly _key As String
    Private ReadOnly _hashCode As Integer

    Public Shared ReadOnly Property Separator() As String
        Get
            Return _SEPARATOR
        End Get
    End Property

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

    Public ReadOnly Property Temperature() As Integer
        Get
            Return _temperature
        End Get
    End Property

    Public ReadOnly Property LigandName() As String
        Get
            Return _ligandName
        End Get
    End Property

    Public ReadOnly Property CurveNameCombination() As CurveNameCombination
        Get
            Return _curveNameCombination
        End Get
    End Property

    Public ReadOnly Property Key() As String
        Get
            Return _key
        End Get
    End Property
#End Region

#Region "Constructors"
    Public Sub New _
    (ByVal fileNumber As Integer, _
     ByVal sampleName As String, _
     ByVal temperature As Integer, _
     ByVal ligandName As String, _
     ByVal curveNameCombination As CurveNameCombination)

        _fileNumber = fileNumber
        _sampleName = sampleName
        _temperature = temperature
        _ligandName = ligandName
        _curveNameCombination = curveNameCombination
        ' VB's & operator turns a Nothing name into an empty text, so a missing ligand gives "3,
        ' S1, 25, , A".
        _key = _fileNumber & _SEPARATOR & _sampleName & _SEPARATOR & _temperature & _SEPARATOR & _ligandName & _SEPARATOR & _curveNameCombination.CombinedValue
        ' The hash is computed once here, which is valid because the key never changes.
        _hashCode = _key.GetHashCode()
    End Sub

    Public Sub New(ByVal section As XmlSection)
        If section Is Nothing Then
            Throw New ArgumentNullException("section")
        End If
        With section
            _fileNumber = .GetInteger(_FILE_NUMBER_NODE)
            _sampleName = .GetString(_SAMPLE_NAME_NODE)
            _temperature = .GetInteger(_TEMPERATURE_NODE)
            _ligandName = .GetString(_LIGAND_NAME_NODE)
            ' The node names must match those in Save, so that a saved key reads back with the
            ' same key string.
            _curveNameCombination = New CurveNameCombination(.GetSection(_CURVE_NAME_COMBINATION_SECTION))
        End With
        ' This must stay the same format as the other constructor, or equal keys read from XML
        ' would not match keys built from values.
        _key = _fileNumber & _SEPARATOR & _sampleName & _SEPARATOR & _temperature & _SEPARATOR & _ligandName & _SEPARATOR & _curveNameCombination.CombinedValue
        _hashCode = _key.GetHashCode()
    End Sub
#End Region

#Region "ObjectBase functions"
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim rmaxkey As SampleMultipleRmaxKey = TryCast(obj, SampleMultipleRmaxKey)
        ' String.Equals compares ordinally and is case-sensitive, so keys that differ only in
        ' letter case are not equal.
        Return rmaxkey IsNot Nothing AndAlso rmaxkey._key.Equals(Me._key)
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return _hashCode
    End Function

    Public Overrides Function ToString() As String
        Return _key
    End Function
#End Region

#Region "Message functions"
    Public Function ToMessage() As String

        Dim sb As New StringBuilder
        With sb
            .Append("  Curve: ")
            .Append(_curveNameCombination.CombinedValue)
            .Append(vbNewLine)

            .Append("  Ligand: ")
            If Not String.IsNullOrEmpty(_ligandName) Then
                .Append(_ligandName)
            Else
                .Append("N/A")
            End If
            .Append(vbNewLine)

            .Append("  Sample: ")
            .Append(_sampleName)
            .Append(vbNewLine)

            .Append("  Temperature: ")
            .Append(_temperature)
            .Append(" (°C)")
            .Append(vbNewLine)

            ' A file number of -1 leaves the File line out of this message; ToScreeningMessage
            ' always writes it.
            If _fileNumber <> -1 Then
                .Append("  File: ")
                .Append(_fileNumber)
                .Append(vbNewLine)
            End If
        End With

        Return sb.ToString
    End Function

    Public Function ToScreeningMessage() As String
        Dim sb As New StringBuilder

        With sb
            .Append("  Sample:")
            .Append(vbTab)
            .Append(_sampleName)
            .Append(vbNewLine)

            .Append("  Ligand:")
            .Append(vbTab)
            If Not String.IsNullOrEmpty(_ligandName) Then
                .Append(_ligandName)
            Else
                .Append("N/A")
            End If
            .Append(vbNewLine)

            .Append("  Curve:")
            .Append(vbTab)
            .Append(_curveNameCombination.CombinedValue)
            .Append(vbNewLine)

            .Append("  File:")
            .Append(vbTab)
            .Append(_fileNumber)
            .Append(vbNewLine)

        End With
        Return sb.ToString
    End Function

    Public Function ToFileName() As String
        ' The values are joined with underscores, for example "3_S1_25_L_A". Any character in
        ' Path.GetInvalidFileNameChars is then replaced by "_".
        Dim fileNameString As String = _fileNumber & "_" & _sampleName & "_" & _temperature & "_" & _ligandName & "_" & _curveNameCombination.CombinedValue
        For Each invalidChar As Char In Path.GetInvalidFileNameChars()
            fileNameString = fileNameString.Replace(invalidChar, "_"c)
        Next

        Return fileNameString
    End Function
#End Region

#Region "Other functions"
    Public Function ToSampleDictionaryKey(ByVal curveName As String) As SampleDictionaryKey
        ' The curve name must belong to this combination; otherwise an ArgumentException is
        ' thrown.
        If Not _curveNameCombination.Contains(curveName) Then
            Throw New ArgumentException("curveName")
        End If
        Return New SampleDictionaryKey(_fileNumber, _sampleName, _temperature, _ligandName, curveName)
    End Function


    Public Sub Save(ByVal section As XmlSection)
        If section Is Nothing Then
            Throw New ArgumentNullException("section")
        End If

        With section
            ' The node names and order here must match what the XmlSection constructor reads.
            .AddChildNode(_FILE_NUMBER_NODE, _fileNumber)

            .AddChildNode(_SAMPLE_NAME_NODE, _sampleName, XmlSectionValueNodeType.Element)

            .AddChildNode(_TEMPERATURE_NODE, _temperature)

            .AddChildNode(_LIGAND_NAME_NODE, _ligandName, XmlSectionValueNodeType.Element)

            ' The child section is created in the same document as section before it is filled and
            ' attached.
            Dim curveNode As XmlSection = Util.CreateSection(_CURVE_NAME_COMBINATION_SECTION, section.Document)
            _curveNameCombination.Save(curveNode)
            .AddChildSection(curveNode)
        End With
    End Sub
#End Region
End Class
