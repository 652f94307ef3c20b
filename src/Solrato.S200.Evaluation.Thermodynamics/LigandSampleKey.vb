Option Strict On
Option Explicit On 

''' <summary>
'''  Represents a unique LigandSample combination.
''' </summary>
''' <remarks>This type is immutable.</remarks>
Friend Class LigandSampleKey
    ''' <summary>
    ''' Changing the separator changes which keys are equal and the text ToString returns.
    ''' </summary>
    Private Const _SEPARATOR As String = ", "


    ''' <summary>
    ''' Creates a key for a given ligand sample combination
    ''' </summary>
    ''' <param name="ligandName">Ligand name.</param>
    ''' <param name="sampleName">Sample name.</param>
    Public Sub New(ByVal ligandName As String, ByVal sampleName As String)

        MyBase.New()
        _ligandName = ligandName
        _sampleName = sampleName
        ' Hashing uses only this joined text, so ("a, b", "c") and ("a", "b, c") share the
        ' text "a, b, c"; equality also compares the ligand name length to tell them apart.
        _key = _ligandName & _SEPARATOR & _sampleName
        ' Computed once. The fields are read-only, so the hash stays valid while the key sits
        ' in a Dictionary.
        _hashCode = _key.GetHashCode()
    End Sub


    ''' <summary>
    ''' Ligand name.
    ''' </summary>
    ''' <returns>The ligand name.</returns>
    Friend ReadOnly Property LigandName() As String
        Get
            Return _ligandName
        End Get
    End Property

    ''' <summary>
    ''' Sample name.
    ''' </summary>
    ''' <returns>The sample name.</returns>
    Friend ReadOnly Property SampleName() As String
        Get
            Return _sampleName
        End Get
    End Property

    ''' <summary>
    ''' Equality test.
    ''' </summary>
    ''' <param name="obj">Other LigandSampleKey.</param>
    ''' <returns>True if the LigandSampleKey is equal.</returns>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim other As LigandSampleKey = TryCast(obj, LigandSampleKey)

        If other IsNot Nothing Then
            ' String.Equals is ordinal and case-sensitive, so "Ab, S" and "ab, S" are
            ' different keys.
            Return other._key.Equals(_key) AndAlso _
                (other._ligandName & String.Empty).Length = (_ligandName & String.Empty).Length
        Else
            ' Nothing or an object of any other type is never equal.
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the hash code of the key.
    ''' </summary>
    ''' <returns>A hash code to be used in hashtables</returns>
    Public Overrides Function GetHashCode() As Integer
        Return _hashCode
    End Function

    ''' <summary>
    ''' Returns a string of the key in the format LigandName, SampleName.
    ''' </summary>
    ''' <returns>String of the key.</returns>
    Public Overrides Function ToString() As String
        Return _key
    End Function

    Private ReadOnly _ligandName As String
    Private ReadOnly _sampleName As String
    Private ReadOnly _key As String
    Private ReadOnly _hashCode As Integer
End Class
