' Represents one keyword as a key, a value and a KeywordType tied to a curve, with key, value and
' curve fields held by the base class. It writes and reads a single tab-separated line of Key=,
' Value= and Type= pairs, and KeywordItemCollection joins those lines with line feeds. Clone and
' SetCurve attach the same content to another curve.
Imports Solrato.Data.DataManagementBase

''' <summary>
''' Represents a keyword entry
''' </summary>
Public Class KeywordItem
    Inherits KeywordItemBase

#Region "Private Declarations"
    Private _type As KeywordType
#End Region

#Region "Constructors"
    Friend Sub New(ByVal curve As CurveItemBase)
        MyBase.New(curve)
        ' Empty strings and Undefined remain for any pair missing from the parsed line.
        _key = ""
        _value = ""
        _type = KeywordType.Undefined
    End Sub

    Friend Sub New(ByVal curve As CurveItemBase, ByVal key As String, ByVal value As String, ByVal keywordType As KeywordType)
        MyBase.New(curve, key, value, False)
        _type = keywordType
    End Sub
#End Region

#Region "Constants"
    'Keyword strings
    Private Const _KEYWORD_KEY As String = "Key"
    Private Const _KEYWORD_VALUE As String = "Value"
    Private Const _KEYWORD_TYPE As String = "Type"
#End Region

#Region "Friend Members used to import/export opened files"

    ''' <summary>
    ''' Parses like ParseSaveStream, except the type text is trimmed before Enum.Parse, so " Spot"
    ''' is accepted here and rejected there; an undeclared name throws in both.
    ''' </summary>
    Friend Sub OpenEvaluationFile(ByVal stream As String)
        Dim key As String
        Dim value As String

        For Each tab As String In stream.Split(ControlChars.Tab)
            If (tab.IndexOf("=") > 0) Then
                key = tab.Substring(0, tab.IndexOf("="))
                value = tab.Substring(tab.IndexOf("=") + 1)
                Select Case key
                    Case _KEYWORD_KEY
                        _key = value
                    Case _KEYWORD_VALUE
                        _value = value
                    Case _KEYWORD_TYPE
                        _type = CType([Enum].Parse(GetType(KeywordType), value.Trim), KeywordType)
                End Select
            End If
        Next
    End Sub

    Friend Function GetSaveStream() As String
        Dim stream As New Text.StringBuilder

        ' Uses the same key names the parsers match; a tab or line feed inside the key or value
        ' would split the entry when read back.
        stream.Append("Key=" & _key)
        stream.Append(ControlChars.Tab)
        stream.Append("Value=" & _value)
        stream.Append(ControlChars.Tab)
        stream.Append("Type=" & FirstDeclaredName(_type))

        Return stream.ToString
    End Function

    Friend Sub ParseSaveStream(ByVal stream As String)
        For Each tab As String In stream.Split(ControlChars.Tab)
            Dim equalsIndex As Integer = tab.IndexOf("=")
            If (equalsIndex > 0) Then
                Dim key As String = tab.Substring(0, equalsIndex)
                Dim value As String = tab.Substring(equalsIndex + 1)

                Select Case key
                    Case _KEYWORD_KEY
                        _key = value
                    Case _KEYWORD_VALUE
                        _value = value
                    Case _KEYWORD_TYPE
                        ' Not trimmed, so spaces around the type name make Enum.Parse throw.
                        Me._type = CType([Enum].Parse(GetType(KeywordType), value), KeywordType)
                End Select
            End If
        Next
    End Sub

#End Region

#Region "Public Properties"

    Public ReadOnly Property Type() As KeywordType
        Get
            Return _type
        End Get
    End Property

#End Region

#Region "Internal methods and properties"

    Friend Sub SetKey(ByVal newKey As String)
        _key = newKey
    End Sub

    Friend Sub SetKeywordType(ByVal type As KeywordType)

        Me._type = type

    End Sub

    Friend Sub SetCurve(ByVal curve As CurveItemBase)
        _curve = curve
    End Sub

    ''' <summary>
    ''' The copy is attached to the given curve and is not added to any collection.
    ''' </summary>
    Public Function Clone(ByVal curve As CurveItemBase) As KeywordItem
        Return New KeywordItem(curve, _key, _value, _type)
    End Function

#End Region

End Class
