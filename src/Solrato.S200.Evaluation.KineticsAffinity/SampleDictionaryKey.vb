' Identifies one evaluated curve by file number, sample name, temperature, ligand name and curve
' name, and formats that identity in several ways. Both constructors build the same
' comma-separated key string from the five values and cache its hash. Equality and hashing go only
' through that key, so instances can serve as dictionary keys. Save writes the five values under
' the node names the XmlSection constructor reads back, so a saved key reloads as an equal key.
Imports System.IO
Imports Solrato.XmlManagement
Imports System.Text
Imports Solrato.StringManagement
Imports Solrato.ExceptionManagement

Public Class SampleDictionaryKey

    ''' <summary>
    ''' Joins the five parts of the key and is also exposed through Separator.
    ''' </summary>
    Private Const _SEPARATOR As String = ", "

    Private Const _FILE_NUMBER_NODE As String = "fileNumber"
    Private Const _SAMPLE_NAME_NODE As String = "sampleName"
    Private Const _TEMPERATURE_NODE As String = "temperature"
    Private Const _LIGAND_NAME_NODE As String = "ligandName"
    Private Const _CURVE_NAME_NODE As String = "curveName"

    Private ReadOnly _fileNumber As Integer
    Private ReadOnly _sampleName As String
    Private ReadOnly _temperature As Integer
    Private ReadOnly _ligandName As String
    Private ReadOnly _curveName As String
    ''' <summary>
    ''' Built once in a constructor; every field is ReadOnly, so the key and the hash cached from it
    ''' stay consistent for the life of the object.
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

    Public ReadOnly Property CurveName() As String
        Get
            Return _curveName
        End Get
    End Property

    Public ReadOnly Property Key() As String
        Get
            Return _key
        End Get
    End Property

    Public Sub New(ByVal fileNumber As Integer, ByVal sampleName As String, ByVal temperature As Integer, ByVal ligandName As String, ByVal curveName As String)
        _fileNumber = fileNumber
        _sampleName = sampleName
        _temperature = temperature
        _ligandName = ligandName
        _curveName = curveName

        ' Example: file 2, sample "S1", temperature 25, ligand "L" and curve "Fc2" give "2, S1,
        ' 25, L, Fc2". A ligand of Nothing concatenates as an empty part, giving "2, S1, 25, ,
        ' Fc2".
        _key = _fileNumber & _SEPARATOR & _sampleName & _SEPARATOR & _temperature & _SEPARATOR & _ligandName & _SEPARATOR & _curveName
        _hashCode = _key.GetHashCode()
    End Sub

    ''' <summary>
    ''' Reads the five values from the child nodes that Save writes, then builds the key exactly as
    ''' the other constructor does.
    ''' </summary>
    Public Sub New(ByVal section As XmlSection)
        Dim reader As XmlSection

        If section Is Nothing Then
            Throw New ArgumentNullException("section")
        End If

        reader = section
        _fileNumber = reader.GetInteger(_FILE_NUMBER_NODE)
        _sampleName = reader.GetString(_SAMPLE_NAME_NODE)
        _temperature = reader.GetInteger(_TEMPERATURE_NODE)
        _ligandName = reader.GetString(_LIGAND_NAME_NODE)
        _curveName = reader.GetString(_CURVE_NAME_NODE)

        _key = _fileNumber & _SEPARATOR & _sampleName & _SEPARATOR & _temperature & _SEPARATOR & _ligandName & _SEPARATOR & _curveName
        _hashCode = _key.GetHashCode()
    End Sub

    ''' <summary>
    ''' Two keys are equal when their key strings match under String.Equals, which compares
    ''' ordinally and case-sensitively; Nothing or any other type is unequal.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim other As SampleDictionaryKey = TryCast(obj, SampleDictionaryKey)
        If (other IsNot Nothing) Then
            Return (other._key.Equals(_key))
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the hash cached from the key, which keeps it consistent with Equals because both
    ''' depend only on the key.
    ''' </summary>
    Public Overrides Function GetHashCode() As Integer
        Return _hashCode
    End Function

    Public Overrides Function ToString() As String
        Return _key
    End Function

    ''' <summary>
    ''' Builds one labelled line per part, with the curve first. An empty or missing ligand prints
    ''' as N/A, and a file number of -1 omits the File line.
    ''' </summary>
    Public Function ToMessage() As String
        Dim message As New StringBuilder

        With message
            .Append("  Curve: ")
            .Append(_curveName)
            .Append(vbCrLf)
            .Append("  Ligand: ")
            If Not String.IsNullOrEmpty(_ligandName) Then
                .Append(_ligandName)
            Else
                .Append("N/A")
            End If
            .Append(vbCrLf)
            .Append("  Sample: ")
            .Append(_sampleName)
            .Append(vbCrLf)

            .Append("  Temperature: ")
            .Append(_temperature)
            .Append(" (°C)")
            .Append(vbCrLf)
            If _fileNumber <> -1 Then
                .Append("  File: ")
                .Append(_fileNumber)
                .Append(vbCrLf)
            End If
        End With
        Return message.ToString
    End Function

    ''' <summary>
    ''' A tab-separated variant ordered sample, ligand, curve, file. It leaves out the temperature
    ''' and always writes the File line, even for -1.
    ''' </summary>
    Public Function ToScreeningMessage() As String
        Dim message As New StringBuilder

        With message
            .Append("  Sample:")
            .Append(vbTab)
            .Append(_sampleName)
            .Append(vbCrLf)
            .Append("  Ligand:")
            .Append(vbTab)
            If Not String.IsNullOrEmpty(_ligandName) Then
                .Append(_ligandName)
            Else
                .Append("N/A")
            End If
            .Append(vbCrLf)

            .Append("  Curve:")
            .Append(vbTab)
            .Append(_curveName)
            .Append(vbCrLf)

            .Append("  File:")
            .Append(vbTab)
            .Append(_fileNumber)
            .Append(vbCrLf)
        End With
        Return message.ToString
    End Function

    ''' <summary>
    ''' Each part is separated by underscore. Invalid file character is replaced by underscore
    ''' </summary>
    ''' <returns>File friendly name</returns>
    Public Function ToFileName() As String
        Dim fileName As String

        ' Example: file 2, sample "A/B", temperature 25, ligand "L" and curve "Fc2" give
        ' "2_A/B_25_L_Fc2", which the loop turns into "2_A_B_25_L_Fc2".
        fileName = _fileNumber & "_" & _sampleName & "_" & _temperature & "_" & _ligandName & "_" & _curveName
        For Each ch As Char In Path.GetInvalidFileNameChars
            fileName = fileName.Replace(ch, "_"C)
        Next
        Return fileName
    End Function

    ''' <summary>
    ''' Writes the two integers as plain values and the three names as CDATA nodes.
    ''' </summary>
    Public Sub Save(ByVal section As XmlSection)
        Dim writer As XmlSection

        If section Is Nothing Then
            Throw New ArgumentNullException("section")
        End If

        writer = section
        writer.AddChildNode(_FILE_NUMBER_NODE, _fileNumber)
        writer.AddChildNode(_SAMPLE_NAME_NODE, _sampleName, XmlSectionValueNodeType.CDATA)
        writer.AddChildNode(_TEMPERATURE_NODE, _temperature)
        writer.AddChildNode(_LIGAND_NAME_NODE, _ligandName, XmlSectionValueNodeType.CDATA)
        writer.AddChildNode(_CURVE_NAME_NODE, _curveName, XmlSectionValueNodeType.CDATA)
        writer = Nothing
    End Sub
End Class
