''' <summary>
''' Holds what is recorded for one command: its name/value Keyword pairs and a count of its
''' injections, which AddInjection raises each time the command recurs.
''' </summary>
Public Class CommandItem
    Private _keywords As New List(Of Keyword)
    ''' <summary>
    ''' Starts at 1 because creating the item counts as the first injection.
    ''' </summary>
    Private _numberOfInjections As Integer = 1
    ''' <summary>
    ''' Returns the live list, so any change a caller makes to it alters this item directly.
    ''' </summary>
    Friend ReadOnly Property Keywords() As List(Of Keyword)
        Get
            Return _keywords
        End Get
    End Property
    Friend ReadOnly Property NumberOfInjections() As Integer
        Get
            Return _numberOfInjections
        End Get
    End Property
    Friend Sub New(ByVal command As String)
    End Sub

    Friend Sub AddKeyword(ByVal name As String, ByVal value As String)
        Dim kw As New Keyword()
        kw.Name = name
        kw.Value = value
        If _keywords.Contains(kw) = False Then
            _keywords.Add(kw)
        End If
    End Sub

    Friend Sub AddInjection()
        _numberOfInjections += 1
    End Sub

    Friend Function ContainsSubString(ByVal key As String) As Boolean
        Dim kw As Keyword
        For Each kw In Keywords
            ' The match is case-sensitive and ordinal and checks names only, not values; an empty
            ' key matches any keyword, and an empty list gives False.
            If kw.Name.Contains(key) = True Then
                Return True
            End If
        Next
        Return False
    End Function

End Class
Public Class Keyword
    Private _name As String
    Private _value As String
    Friend Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal Value As String)
            _name = Value
        End Set
    End Property
    Friend Property Value() As String
        Get
            Return _value
        End Get
        Set(ByVal Value As String)
            _value = Value
        End Set
    End Property

End Class
