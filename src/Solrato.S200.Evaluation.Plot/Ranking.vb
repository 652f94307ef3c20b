' Holds one ranking entry: an id, a name, a numeric level, an integer value, a colour, a cursor id
' and a lowest-range flag. Rankings sort in ascending order of level through IComparable. Setting
' Level raises UpdateLevel so listeners can follow changes. Save and Open write and read the id,
' flag, name, level and value, but not the colour or cursor id.
Imports Solrato.ExceptionManagement
Public Class Ranking
    Implements System.IComparable

    Private _id As Integer
    Private _name As String
    Private _level As Double
    Private _value As Integer
    Private _color As System.Drawing.Color
    Private _cursorId As Integer
    Private _isLowestRange As Boolean

    Friend Event UpdateLevel(ByVal value As Double)

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="id">Integer, id of ranking</param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal id As Integer)
        ' Only the id and the flag are set here; level and value start at 0, the name at Nothing
        ' and the colour at Color.Empty.
        _id = id
        _isLowestRange = False
    End Sub

    Friend ReadOnly Property Id() As Integer
        Get
            Return _id
        End Get
    End Property


    Friend Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    ''' <summary>
    ''' UpdateLevel is raised on every assignment, even when the new value equals the old one.
    ''' </summary>
    Friend Property [Level]() As Double
        Get
            Return _level
        End Get
        Set(ByVal value As Double)
            _level = value
            RaiseEvent UpdateLevel(value)
        End Set
    End Property


    Friend Property [Value]() As Integer
        Get
            Return _value
        End Get
        Set(ByVal value As Integer)
            _value = value
        End Set
    End Property


    Friend Property Color() As System.Drawing.Color
        Get
            Return _color
        End Get
        Set(ByVal value As System.Drawing.Color)
            _color = value
        End Set
    End Property


    Friend Property IsLowestRange() As Boolean
        Get
            Return _isLowestRange
        End Get
        Set(ByVal value As Boolean)
            _isLowestRange = value
        End Set

    End Property


    Friend Property CursorId() As Integer
        Get
            Return _cursorId
        End Get
        Set(ByVal value As Integer)
            _cursorId = value
        End Set
    End Property

    ''' <summary>
    ''' Orders by Level in ascending order: this 5 against another at 7 returns -1. If either level
    ''' is NaN, both comparisons are false and 0 is returned.
    ''' </summary>
    Public Overloads Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim _compareTo As Ranking
        Try
            ' A non-Ranking argument fails the cast and is rethrown wrapped as "Invalid object
            ' type". A Nothing argument passes the cast and instead fails on .Level below.
            _compareTo = DirectCast(obj, Ranking)
        Catch ex As Exception
            Throw New SolratoException("Invalid object type", ex)
        End Try

        Try
            If _compareTo.Level > Level Then
                Return -1
            ElseIf _compareTo.Level < Level Then
                Return 1
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw New SolratoException("Failed to sort ascending", ex)
        End Try
    End Function

    Private Const _ID_NODE As String = "id"
    Private Const _IS_LOWEST_RANGE_NODE As String = "isLowestRange"
    Private Const _NAME_NODE As String = "name"
    Private Const _LEVEL_NODE As String = "level"
    Private Const _VALUE_NODE As String = "value"
    ''' <summary>
    ''' The name is written as an attribute and the other four values as child nodes. Open reads
    ''' them back by the same node names, so the constants are shared by both methods.
    ''' </summary>
    Friend Overridable Sub Save(ByVal section As Solrato.XmlManagement.XmlSection)
        section.AddChildNode(_ID_NODE, _id)
        section.AddChildNode(_IS_LOWEST_RANGE_NODE, _isLowestRange)
        section.AddChildNode(_NAME_NODE, _name, XmlManagement.XmlSectionValueNodeType.Attribute)
        section.AddChildNode(_LEVEL_NODE, _level)
        section.AddChildNode(_VALUE_NODE, _value)

    End Sub

    ''' <summary>
    ''' Fields are assigned directly, so loading a level does not raise UpdateLevel.
    ''' </summary>
    Friend Overridable Sub Open(ByVal section As Solrato.XmlManagement.XmlSection)
        _id = section.GetInteger((_ID_NODE))
        _isLowestRange = section.GetBoolean((_IS_LOWEST_RANGE_NODE))
        _name = section.GetString((_NAME_NODE))
        _level = section.GetDouble((_LEVEL_NODE))
        _value = section.GetInteger((_VALUE_NODE))
    End Sub
End Class
